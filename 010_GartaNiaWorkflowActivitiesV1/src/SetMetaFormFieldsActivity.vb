' Atomic activity that sets meta-form fields. Before execution, it copies the runtime's workflow
' property list into Data and turns each field whose value points at a workflow property into a
' fixed numeric value. After execution, it reads the changed properties from the server reply and
' writes them back to the runtime. Both steps therefore work on the same property store reached
' through WorkflowRuntime.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.Runtime
Imports System.Workflow.Runtime.Hosting
Imports GartaNia.SharedControls
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Workflow.ActivityDataV1
Imports GartaNia.Workflow.Common

<ToolboxBitmap(GetType(BaseSequenceActivity), "element_into.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class SetMetaFormFieldsActivity
    Inherits AtomicActivity(Of SetMetaFormFieldsActivityData)

#Region "Protected Methods Must Be Overriden"

    ''' <summary>
    ''' No rules apply here; validation always returns an empty array.
    ''' </summary>
    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim ValidationErrorCollection As List(Of ValidationError) = New List(Of ValidationError)
        Return ValidationErrorCollection.ToArray()
    End Function

    Protected Overrides Sub BeforeExecute()
        Data.WorkflowPropertyList = Me.WorkflowRuntime.GetWorkflowPropertyList()
        ApplyTags()
    End Sub

    Protected Overrides Sub AfterExecute()
        ' The server reply in ExecuteOnServerResult is deserialized into result data, whose
        ' changed properties are pushed back into the runtime.
        Dim d As SetMetaFormFieldsActivityResultData = SetMetaFormFieldsActivityResultData.Deserialize(Me.ExecuteOnServerResult)
        Me.WorkflowRuntime.SetWorkflowProperty(d.ChangedWorkflowPropertyList)
        d = Nothing
    End Sub

    Private Sub ApplyTags()
        ' A field is considered only when both combo strings parse. The value member is then
        ' looked up by the base field type of the second combo.
        For Each _SetMetaFormField As DesigneClasses.SetMetaFormField In Data.SetFieldsCollection
            Dim comboItem1 As ComboItem = Nothing
            Dim comboItem2 As ComboItem = Nothing

            If ComboItem.TryFromXMLString(_SetMetaFormField.Combo1, comboItem1) AndAlso ComboItem.TryFromXMLString(_SetMetaFormField.Combo2, comboItem2) Then
                Dim obj As Object = DesigneClasses.SetMetaFormField.GetValueMemberObject(_SetMetaFormField, comboItem2.BaseFieldType)
                If TypeOf obj Is ComboItem Then
                    Dim baseFieldMember As ComboItem = CType(obj, ComboItem)

                    ' Only workflow-property members are rewritten; any other value member leaves
                    ' the field unchanged.
                    If baseFieldMember.BaseFieldType = BaseFieldType.WorkflowProperty Then
                        Dim fieldType As BaseFieldType
                        Dim memberValueType As ValueType
                        ' The two array kinds map to IntArray with CollectionIntWfPropety, and the
                        ' two single kinds map to Int with IntWfPropety. A kind outside these four
                        ' cases leaves both variables at their zero defaults.
                        Select Case CType(baseFieldMember.TypeMember, ValueType)
                            Case ValueType.IntWFP
                                fieldType = BaseFieldType.IntWfPropety
                                memberValueType = ValueType.Int
                            Case ValueType.IntArrayWFP
                                fieldType = BaseFieldType.CollectionIntWfPropety
                                memberValueType = ValueType.IntArray
                            Case ValueType.StringWFP
                                fieldType = BaseFieldType.IntWfPropety
                                memberValueType = ValueType.Int
                            Case ValueType.StringArrayWFP
                                fieldType = BaseFieldType.CollectionIntWfPropety
                                memberValueType = ValueType.IntArray
                        End Select
                        ' The member's name is expanded with local tags and used only if the
                        ' result is numeric. For example, a tag expanding to 42 replaces the
                        ' second combo with an item of value 42, while text such as abc leaves the
                        ' field as it was.
                        Dim baseFieldMemberValue As String = ApplyLocalTags(baseFieldMember.NameMember)
                        If Not String.IsNullOrEmpty(baseFieldMemberValue) AndAlso IsNumeric(baseFieldMemberValue) Then
                            comboItem2 = New ComboItem(CInt(baseFieldMemberValue), baseFieldMember.DisplayMember, baseFieldMember.NameMember, memberValueType, fieldType)
                            DesigneClasses.SetMetaFormField.SetValueMemberObject(_SetMetaFormField, Nothing, comboItem1, comboItem2, False)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

#End Region
End Class
