' Builds the source text of one condition row, either as a C#-like expression or, when
' GenerateVBCondition is set, as a call to a VB helper function. GetConditionString picks a format
' string from Operation and TableId. It fills that string with three parts: the left operand from
' GetLeftConditionString or GetFieldName, the operator text from GetOperationCode or
' GetVBOperationCode, and the right operand from GetRightConditionString. Document rows use
' bracketed field names and function-style operators, while other tables use member access on
' "this". The shared overloads map field types and AND/OR row joiners without an instance.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.SharedControls

Public Class SingleConditionRow
    ''' <summary>
    ''' The first argument becomes WorkflowTableId and the second becomes TableId, which drives all
    ''' formatting; GetFieldName treats a TableId equal to WorkflowTableId the same as Workflow.
    ''' </summary>
    Public Sub New(tableId As TableId, objectTableId As TableId, leftCondition As ComboItem, operation As Operations, rightCondition As Object)
        _WorkflowTableId = tableId
        _TableId = objectTableId
        _LeftCondition = leftCondition
        _Operation = operation
        _RightCondition = rightCondition
    End Sub

    Public Property WorkflowTableId As TableId

    Property TableId As TableId

    Property LeftCondition As ComboItem

    Property Operation As Operations

    Property RightCondition As Object

    ''' <summary>
    ''' When true, every builder switches to VB syntax, so set it before calling GetConditionString.
    ''' </summary>
    Property GenerateVBCondition As Boolean = False

    ''' <summary>
    ''' Returns the condition as text, for example " this.amount == 5" for Equal on a non-Document
    ''' table, or "[amount]==5" on Document.
    ''' </summary>
    Function GetConditionString() As String
        Dim sb As New System.Text.StringBuilder
        Dim left As String
        Dim formatString As String = Nothing

        ' VB mode wraps everything in a helper call, for example Equal on field "amount" with
        ' Integer 5 gives "helper.Equal(amount, 5)"; IsEmpty instead compares the helper's result
        ' with the right operand.
        If GenerateVBCondition Then
            formatString = "{1}({0}, {2})"
            If Operation = GartaNia.Fundamentals.Enums.Operations.IsEmpty Then
                formatString = "{1}({0}) = {2}"
            End If
            left = GetLeftConditionString()
            Return String.Format(formatString, left, GetVBOperationCode(), GetRightConditionString(left))
        End If

        Select Case Operation
            Case Operations.Contains, Operations.StartsWith, Operations.EndsWith
                If TableId = TableId.Document Then
                    formatString = "{1}({0},{2})"
                Else
                    ' Non-Document string tests become method calls on the member, for example
                    ' Contains with "abc" gives " this.name.Contains(@""abc"")".
                    formatString = " {0}.{1}({2})"
                End If
                left = GetLeftConditionString()
            Case Operations.NotContains, Operations.NotStartsWith, Operations.NotEndsWith
                If TableId = TableId.Document Then
                    formatString = "{1}({0},{2})"
                Else
                    ' The negation comes from this "!" prefix, because GetOperationCode returns
                    ' the positive method name (Contains, StartsWith, EndsWith) for non-Document
                    ' tables, so NotContains yields " !this.name.Contains(@""abc"")".
                    formatString = " !{0}.{1}({2})"
                End If
                left = GetLeftConditionString()

            Case Operations.IsEmpty
                If TableId = Enums.TableId.Document Then
                    formatString = "{1}({0})=={2}"
                    left = GetLeftConditionString()
                Else
                    ' Outside Document the left side is the bare field name in quotes, not
                    ' "this.name", because the Is...MetaFieldEmpty method receives the name
                    ' itself.
                    formatString = " {1}(""{0}"") == {2}"
                    left = GetFieldName()
                End If

            Case Operations.In, Operations.NotIn
                formatString = "{1}({0},{2})"
                left = GetLeftConditionString()
            Case Operations.PickerContainAll, Operations.PickerNOTContainAny, Operations.PickerEqual, Operations.NotPickerEqual
                formatString = " {1}({0}, {2})"
                left = GetLeftConditionString()
            Case Else
                If TableId = TableId.Document Then
                    formatString = "{0}{1}{2}"
                Else
                    formatString = " {0} {1} {2}"
                End If
                left = GetLeftConditionString()
        End Select

        ' String.Format turns a Nothing argument into an empty string, so an unrecognised
        ' right-hand type leaves the third slot blank.
        sb.Append(String.Format(formatString, left, GetOperationCode(), GetRightConditionString(left)))

        Return sb.ToString
    End Function

    ''' <summary>
    ''' The left operand has three shapes: the bare name in VB mode, "[name]" for Document, and
    ''' "this.name" otherwise; the workflowStarter field on Workflow gets ".ToString()" appended,
    ''' matched case-insensitively.
    ''' </summary>
    Private Function GetLeftConditionString() As String
        If GenerateVBCondition Then
            Return GetFieldName()
        End If

        If TableId = Enums.TableId.Workflow AndAlso LeftCondition.NameMember.ToLower = "workflowStarter".ToLower Then
            Return "this." & GetFieldName() & ".ToString()"
        ElseIf TableId = Enums.TableId.Document Then
            Return "[" & GetFieldName() & "]"
        End If
        Return "this." & GetFieldName()
    End Function

    ''' <summary>
    ''' Same-table and Workflow fields use the lowercased name alone, and Document does too; any
    ''' other table prefixes its lowercased enum name, for example a table named Order and field
    ''' "Amount" give "order_amount".
    ''' </summary>
    Private Function GetFieldName() As String
        Select Case TableId
            Case WorkflowTableId, Enums.TableId.Workflow
                Return LeftCondition.NameMember.ToLower()
            Case Enums.TableId.Document
                Return LeftCondition.NameMember.ToLower
            Case Else
                Return $"{TableId.ToString.ToLower}_{LeftCondition.NameMember.ToLower}"
        End Select
    End Function

    ''' <summary>
    ''' fieldName is the already built left operand; it is used only to detect the ModifiedFirstName
    ''' built-in field.
    ''' </summary>
    Private Function GetRightConditionString(fieldName As String) As String
        Dim Right As String = Nothing

        If TypeOf RightCondition Is ComboItem Then
            ' The inner call yields a BaseFieldType, with IsEmpty forcing Bool, and the outer
            ' private overload turns that into a System.Type for ToCodeString.
            Dim systemType As Type = GetSystemTypeOfField(GetSystemTypeOfField(_LeftCondition, Operation))

            Right = DirectCast(RightCondition, ComboItem).ToCodeString(TableId = TableId.Workflow, systemType, TableId = TableId.Document)

            ' Document expressions need capitalised boolean literals, so the lowercase results are
            ' rewritten; any other casing passes through unchanged.
            If TableId = Enums.TableId.Document Then
                If Right = "true" Then
                    Right = "True"
                End If

                If Right = "false" Then
                    Right = "False"
                End If
            End If

        ElseIf TypeOf RightCondition Is String Then
            Dim tmpRightValue = CType(RightCondition, String)

            ' For the ModifiedFirstName field a non-empty value is normalised to a leading dot and
            ' lower case, for example "Abc" becomes ".abc".
            If fieldName.ToLower().Contains(Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ModifiedFirstName.ToString.ToLower) And
                Not String.IsNullOrEmpty(tmpRightValue) Then
                If Not tmpRightValue(0) = "."c Then
                    tmpRightValue = $".{tmpRightValue}"
                End If
                tmpRightValue = tmpRightValue.ToLower
            End If

            If TableId = Enums.TableId.Document Then
                ' Document values are wrapped in StringValue(...) without quotes or escaping.
                Right = $"StringValue({tmpRightValue})"
            Else
                If GenerateVBCondition Then
                    ' Embedded quotes are doubled in both syntaxes, for example He said "hi"
                    ' becomes @"He said ""hi""" in C# verbatim form and the same without @ in VB.
                    Right = $"""{tmpRightValue.Replace("""", """""")}"""
                Else
                    Right = $"@""{tmpRightValue.Replace("""", """""")}"""
                End If
            End If
        ElseIf TypeOf RightCondition Is Integer Then
            Right = CStr(RightCondition)
        ElseIf TypeOf RightCondition Is Double Then
            ' CStr formats with the current culture, so the local decimal separator is replaced by
            ' a dot, for example 2,5 under a comma culture becomes "2.5"; any type other than
            ' ComboItem, String, Integer or Double returns Nothing.
            Right = CStr(RightCondition).Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        End If

        Return Right
    End Function

    Public Shared Function GetActionType(comboItem As ComboItem) As ConditionRowActionType
        If comboItem Is Nothing Then
            ' Nothing converted to the enum return type gives its default zero value, not a null.
            Return Nothing
        End If
        Return CType(comboItem.ValueMember, ConditionRowActionType)
    End Function

    Shared Function GetSystemTypeOfField(comboItem As ComboItem, operation As Operations) As BaseFieldType
        Dim retVal As BaseFieldType = BaseFieldType.String

        ' An emptiness check always compares against a boolean, whatever the field's own type is.
        If operation = Operations.IsEmpty Then
            Return BaseFieldType.Bool
        End If
        Return GetSystemTypeOfField(comboItem)
    End Function

    ''' <summary>
    ''' With no item the type defaults to String. Built-in fields resolve through their
    ''' GartaniaBuiltInField type. IconSet items carry their actual type in TypeMember.
    ''' </summary>
    Shared Function GetSystemTypeOfField(comboItem As ComboItem) As BaseFieldType
        Dim retVal As BaseFieldType = BaseFieldType.String

        If comboItem IsNot Nothing Then
            If comboItem.BaseFieldType = BaseFieldType.BuiltInField Then
                retVal = Converting.ConvertToBaseFieldType(CType(comboItem.TypeMember(), MicrosoftOfficeProperty.GartaniaBuiltInField))
            ElseIf comboItem.BaseFieldType = BaseFieldType.IconSet Then
                retVal = CType(comboItem.TypeMember, BaseFieldType)
            Else
                retVal = comboItem.BaseFieldType()
            End If
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Date fields map to Double, so ToCodeString receives GetType(Double) for them; every unlisted
    ''' type, including Text, becomes String.
    ''' </summary>
    Private Function GetSystemTypeOfField(FieldType As BaseFieldType) As Type
        Select Case FieldType
            Case BaseFieldType.YesNo, BaseFieldType.Bool
                Return GetType(Boolean)

            Case BaseFieldType.Integer, BaseFieldType.RadioButton, BaseFieldType.ComboBox
                Return GetType(Integer)

            Case BaseFieldType.Double, BaseFieldType.Date
                Return GetType(Double)

            Case Else
                Return GetType(String)
        End Select
    End Function

    ''' <summary>
    ''' Gives the VB helper name for the row's Operation; In, NotIn and unlisted operations return
    ''' an empty string.
    ''' </summary>
    Public Function GetVBOperationCode() As String
        Dim retVal As String = String.Empty

        Select Case Operation
            Case Operations.Equal
                retVal = "helper.Equal"
            Case Operations.NotEqual
                retVal = "helper.NotEqual"
            Case Operations.Less
                retVal = "helper.Less"
            Case Operations.LessEqual
                retVal = "helper.LessEqual"
            Case Operations.Great
                retVal = "helper.Great"
            Case Operations.GreatEqual
                retVal = "helper.GreatEqual"
            Case Operations.IsEmpty
                retVal = "helper.IsEmpty"

            Case Operations.Contains
                retVal = "helper.Contains"
            Case Operations.NotContains
                retVal = "helper.NotContains"

            Case Operations.StartsWith
                retVal = "helper.StartsWith"
            Case Operations.NotStartsWith
                retVal = "helper.NotStartsWith"

            Case Operations.EndsWith
                retVal = "helper.EndsWith"
            Case Operations.NotEndsWith
                retVal = "helper.NotEndsWith"

            Case Operations.PickerEqual
                retVal = "helper.PickerEqual"
            Case Operations.NotPickerEqual
                retVal = "helper.PickerNotEqual"

            Case Operations.PickerContainAll
                retVal = "helper.PickerContains"
            Case Operations.PickerNOTContainAny
                retVal = "helper.PickerNotContains"

            Case Operations.In

        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Outside Document, the Not... string operations return the positive method name, because
    ''' GetConditionString supplies the "!" prefix.
    ''' </summary>
    Public Function GetOperationCode() As String
        Dim retVal As String = String.Empty

        Select Case Operation
            Case Operations.Contains
                retVal = "Contains"
            Case Operations.StartsWith
                retVal = "StartsWith"
            Case Operations.EndsWith
                retVal = "EndsWith"
            Case Operations.NotContains
                If TableId = TableId.Document Then
                    retVal = "DoNotContain"
                Else
                    retVal = "Contains"
                End If
            Case Operations.NotStartsWith
                If TableId = TableId.Document Then
                    retVal = "DoNotStartsWith"
                Else
                    retVal = "StartsWith"
                End If
            Case Operations.NotEndsWith
                If TableId = TableId.Document Then
                    retVal = "DoNotEndsWith"
                Else
                    retVal = "EndsWith"
                End If

            Case Operations.Equal
                retVal = "=="

            Case Operations.In
                retVal = "In"
            Case Operations.NotIn
                retVal = "NotIn"

            Case Operations.Less
                retVal = "<"
            Case Operations.LessEqual
                retVal = "<="
            Case Operations.Great
                retVal = ">"
            Case Operations.GreatEqual
                retVal = ">="
            Case Operations.NotEqual
                retVal = "!="

            Case Operations.PickerContainAll
                If TableId = TableId.Document Then
                    retVal = "PickerContainAll"
                Else
                    retVal = "this.PickerContainAll"
                End If
            Case Operations.PickerNOTContainAny
                If TableId = TableId.Document Then
                    retVal = "PickerNotContainAny"
                Else
                    retVal = "this.PickerNotContainAny"
                End If
            Case Operations.PickerEqual
                If TableId = TableId.Document Then
                    retVal = "PickerEqual"
                Else
                    retVal = "this.PickerEqual"
                End If
            Case Operations.NotPickerEqual
                If TableId = TableId.Document Then
                    retVal = "NotPickerEqual"
                Else
                    retVal = "!this.PickerEqual"
                End If

            ' The field type is resolved like GetSystemTypeOfField except that IconSet counts as
            ' Text rather than using TypeMember.
            Case Operations.IsEmpty
                Dim fType As BaseFieldType

                If LeftCondition.BaseFieldType = BaseFieldType.BuiltInField Then
                    fType = Converting.ConvertToBaseFieldType(CType(LeftCondition.TypeMember(), MicrosoftOfficeProperty.GartaniaBuiltInField))
                ElseIf LeftCondition.BaseFieldType = BaseFieldType.IconSet Then
                    fType = BaseFieldType.Text
                Else
                    fType = LeftCondition.BaseFieldType
                End If
                If TableId = Enums.TableId.Document Then
                    ' Document uses just two checks: String_IsNullOrEmpty for Text and LongText,
                    ' and IsMetaFieldEmpty for everything else.
                    Select Case fType
                        Case BaseFieldType.Text, BaseFieldType.LongText
                            retVal = "String_IsNullOrEmpty"
                        Case Else
                            retVal = "IsMetaFieldEmpty"
                    End Select
                Else
                    ' Each field type has its own emptiness method; YesNo, ResourceBox, OCR,
                    ' MicroData, BuiltInField and unlisted types leave the result empty.
                    Select Case fType
                        Case BaseFieldType.Integer
                            retVal = "this.IsIntegerMetaFieldEmpty"
                        Case BaseFieldType.Double
                            retVal = "this.IsDoubleMetaFieldEmpty"
                        Case BaseFieldType.Date
                            retVal = "this.IsDateMetaFieldEmpty"
                        Case BaseFieldType.Text, BaseFieldType.LongText
                            retVal = "this.IsTextMetaFieldEmpty"
                        Case BaseFieldType.Picker, BaseFieldType.Universal, BaseFieldType.AutoAssign
                            retVal = "this.IsPickerMetaFieldEmpty"
                        Case BaseFieldType.ComboBox
                            retVal = "this.IsComboBoxMetaFieldEmpty"
                        Case BaseFieldType.RadioButton
                            retVal = "this.IsRadioButtonMetaFieldEmpty"
                        Case BaseFieldType.YesNo
                        Case BaseFieldType.ResourceBox
                        Case BaseFieldType.OCR
                        Case BaseFieldType.MicroData
                        Case BaseFieldType.BuiltInField
                    End Select
                End If

        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Joiner placed between rows in C#-like output; values other than ORR and AND give an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetOperationCode(operation As RowOperators) As String
        Dim retVal As String = String.Empty

        Select Case operation
            Case RowOperators.ORR
                retVal = "||"
            Case RowOperators.AND
                retVal = "&&"
        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' The VB joiners carry their own surrounding spaces, unlike "||" and "&amp;&amp;".
    ''' </summary>
    Public Shared Function GetVBOperationCode(operation As RowOperators) As String
        Dim retVal As String = String.Empty

        Select Case operation
            Case RowOperators.ORR
                retVal = " Or "
            Case RowOperators.AND
                retVal = " And "
        End Select

        Return retVal
    End Function
End Class
