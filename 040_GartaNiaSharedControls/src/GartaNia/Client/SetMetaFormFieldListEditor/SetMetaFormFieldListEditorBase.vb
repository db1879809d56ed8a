Namespace Global.GartaNia.Client.SetMetaFormFieldListEditor
    ''' <summary>
    ''' Grid of meta form fields and the values a workflow sets into them. The field is chosen from
    ''' the menu of form fields; a number or text value is typed in place, any other value is
    ''' chosen from the value menu (RightGridColumnContextMenu, which the derived editor fills, e.g.
    ''' with the workflow system properties). The grid adds and deletes rows itself.
    ''' </summary>
    Public Class SetMetaFormFieldListEditorBase
        Inherits GreedWithMenu

        Private WithEvents FieldGrid As System.Windows.Forms.DataGridView
        Private ReadOnly FieldColumn As New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "FieldColumn", .FillWeight = 50}
        Private ReadOnly ValueColumn As New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "ValueColumn", .FillWeight = 50}
        Private ReadOnly FieldContextMenuStrip As New System.Windows.Forms.ContextMenuStrip
        Private ReadOnly ValueContextMenuStrip As New System.Windows.Forms.ContextMenuStrip

        Public Sub New()
            FieldGrid = New System.Windows.Forms.DataGridView With {
                .Dock = System.Windows.Forms.DockStyle.Fill,
                .AllowUserToAddRows = True,
                .AllowUserToDeleteRows = True,
                .AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill,
                .SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect,
                .RowHeadersWidth = 24}
            FieldGrid.Columns.AddRange(FieldColumn, ValueColumn)
            Me.Controls.Add(FieldGrid)
            Me._DataGrid = FieldGrid
            FieldColumn.HeaderText = Fundamentals.Label.GetLabel("@Property_FieldName")
            ValueColumn.HeaderText = Fundamentals.Label.GetLabel("@Workflow_ConditionValue")
        End Sub

        ''' <summary>Whether a field may be set to an empty value.</summary>
        Public Overridable ReadOnly Property EmptyValueAvailable As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides ReadOnly Property FieldGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
            Get
                Return FieldColumn
            End Get
        End Property

        Protected Overrides ReadOnly Property ValueGridColumn As System.Windows.Forms.DataGridViewTextBoxColumn
            Get
                Return ValueColumn
            End Get
        End Property

        Protected Overrides ReadOnly Property RightGridColumnContextMenu As System.Windows.Forms.ContextMenuStrip
            Get
                Return ValueContextMenuStrip
            End Get
        End Property

        ''' <summary>
        ''' Reading gives a field for each row that has one. With validate, a row without a value
        ''' (where no empty value is allowed) is left out, and with showMessages the user is told.
        ''' Writing replaces the rows.
        ''' </summary>
        Public Property SetMetaFormFieldList(validate As Boolean, showMessages As Boolean) As Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormFieldList
            Get
                Dim list As New Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormFieldList
                For Each row As System.Windows.Forms.DataGridViewRow In FieldGrid.Rows
                    If row.IsNewRow Then Continue For
                    Dim field As Global.GartaNia.SharedControls.ComboItem = TryCast(row.Cells(FieldColumn.Index).Value, Global.GartaNia.SharedControls.ComboItem)
                    If field Is Nothing Then Continue For
                    Dim value As Object = row.Cells(ValueColumn.Index).Value
                    If value Is Nothing OrElse Convert.IsDBNull(value) Then
                        If validate AndAlso Not EmptyValueAvailable Then
                            If showMessages Then Me.MsgBox(Fundamentals.Label.GetLabel("@Workflow_SomeRowsAreEmpty"), MsgBoxStyle.Exclamation)
                            Continue For
                        End If
                    End If
                    Dim setField As New Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField
                    Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField.SetValueMemberObject(setField, Nothing, field, value, True)
                    list.Add(setField)
                Next
                Return list
            End Get
            Set(value As Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormFieldList)
                _EnableRaiseEvents = False
                FieldGrid.Rows.Clear()
                If value IsNot Nothing Then
                    For Each setField As Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField In value
                        Dim field As Global.GartaNia.SharedControls.ComboItem = Nothing
                        If Not Global.GartaNia.SharedControls.ComboItem.TryFromXMLString(setField.Combo1, field) Then Continue For
                        Dim fieldValue As Object = Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField.GetValueMemberObject(setField, field.BaseFieldType)
                        FieldGrid.Rows.Add(field, fieldValue)
                    Next
                End If
                _EnableRaiseEvents = True
            End Set
        End Property

        Private Sub FieldGrid_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles FieldGrid.CellBeginEdit
            If MenuLoader Is Nothing Then Return
            If IsStartLocationNotSet() Then SetStartLocation(e)
            If e.ColumnIndex = FieldColumn.Index Then
                MenuLoader.RenderSetMetaFormFieldListMenu(FieldContextMenuStrip)
                FieldContextMenuStrip.Show(FieldGrid, GetMenuLocation())
                e.Cancel = True
            ElseIf e.ColumnIndex = ValueColumn.Index Then
                Dim field As Global.GartaNia.SharedControls.ComboItem = GetRowFieldComboItem(e.RowIndex)
                If field Is Nothing Then
                    e.Cancel = True
                Else
                    Select Case SingleConditionRow.GetSystemTypeOfField(field)
                        Case Fundamentals.Enums.Designer.BaseFieldType.Integer
                            e.Cancel = EditSimpleValue(GetType(Integer))
                        Case Fundamentals.Enums.Designer.BaseFieldType.Double, Fundamentals.Enums.Designer.BaseFieldType.Numeric
                            e.Cancel = EditSimpleValue(GetType(Double))
                        Case Fundamentals.Enums.Designer.BaseFieldType.String, Fundamentals.Enums.Designer.BaseFieldType.Text,
                             Fundamentals.Enums.Designer.BaseFieldType.MultiLineText
                            e.Cancel = EditSimpleValue(GetType(String))
                        Case Fundamentals.Enums.Designer.BaseFieldType.Bool, Fundamentals.Enums.Designer.BaseFieldType.CheckBox,
                             Fundamentals.Enums.Designer.BaseFieldType.Boolean
                            e.Cancel = BuildCheckComboItem()
                        Case Else
                            If ValueContextMenuStrip.Items.Count > 0 Then
                                ValueContextMenuStrip.Show(FieldGrid, GetMenuLocation())
                                e.Cancel = True
                            Else
                                e.Cancel = EditSimpleValue(GetType(String))
                            End If
                    End Select
                End If
            End If
            ClearStartLocation()
        End Sub

        ''' <summary>A new field makes the old value meaningless, so it is cleared.</summary>
        Private Sub FieldGrid_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FieldGrid.CellValueChanged
            If _EnableRaiseEvents AndAlso e.RowIndex > -1 AndAlso e.ColumnIndex = FieldColumn.Index Then
                FieldGrid.Rows(e.RowIndex).Cells(ValueColumn.Index).Value = Nothing
            End If
        End Sub

    End Class
End Namespace
