' Workflow activity that creates a department and publishes the new record's id as the
' createdObjectId system property. Name and Description are rewritten through ApplyLocalTags after
' the base BeforeExecute runs. GetValidationErrors requires a name and a DepartmentLocation that
' is valid for OU, and AfterExecute parses ExecuteOnServerResult into an id. AddCode and
' RemoveCode share _CodeTypeMemberCollection, so removing the generated property deletes exactly
' what was added.
Imports System.Drawing
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.Activities
Imports System.Workflow.Activities.Rules
Imports GartaNia.Workflow.Common
Imports System.CodeDom
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.Common.ErrorHandling
Imports System.Xml.Serialization
Imports GartaNia.Workflow.Common.Designers
Imports GartaNia.Workflow.Common.XomlSerializeHelper
Imports GartaNia.Workflow.Common.Designers.ComboBoxes
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors
Imports GartaNia.Fundamentals.Enums.WFFundamentalEnums
<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "OU_16x16.png")>
<System.Workflow.ComponentModel.Compiler.ActivityValidatorAttribute(GetType(GartaniaActivityValidator))>
Public Class CreateDepartmentActivity
    Inherits AtomicActivity(Of CreateDepartmentData)
    Implements ICustomCodeContainer
    ''' <summary>
    ''' Holds the members from AddCode; RemoveCode deletes them and clears the list, so calling
    ''' AddCode twice without RemoveCode in between would hold both sets.
    ''' </summary>
    Private _CodeTypeMemberCollection As CodeTypeMemberCollection = New CodeTypeMemberCollection

    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()
        Data.Name = ApplyLocalTags(Data.Name)
        Data.Description = ApplyLocalTags(Data.Description)

    End Sub

    Public Overrides Function GetValidationErrors() As System.Workflow.ComponentModel.Compiler.ValidationError()
        Dim validationErrors As New List(Of System.Workflow.ComponentModel.Compiler.ValidationError)
        If String.IsNullOrEmpty(Data.Name) Then
            validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("DepartmentName"))
        End If
        ' The location must pass IsValid for the workflow's base table and the OU table id.
        If Not Data.DepartmentLocation.IsValid(WorkflowBasedOnTableId, Fundamentals.Enums.TableId.OU) Then
            validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("DepartmentLocation"))
        End If

        Return validationErrors.ToArray()
    End Function

    Protected Overrides Sub AfterExecute()
        Dim newId As Integer = 0
        ' A result such as "17" sets createdObjectId to 17. "0", "-1", text or an empty string
        ' leave the property untouched, because newId stays at or below 0.
        Integer.TryParse(ExecuteOnServerResult, newId)
        If newId > 0 Then
            SetActivitySystemProperty("createdObjectId", newId)
        End If
    End Sub


    Public Sub AddCode(ByVal codeTypeDeclaration As CustomCodeTypeDeclaration) Implements ICustomCodeContainer.AddCode
        _CodeTypeMemberCollection.AddRange(codeTypeDeclaration.AddActivityProperty(Me.Name, "createdObjectId", GetType(Integer)))
    End Sub


    Public Sub RemoveCode(ByVal codeTypeDeclaration As CustomCodeTypeDeclaration) Implements ICustomCodeContainer.RemoveCode
        codeTypeDeclaration.DeleteMemberList(_CodeTypeMemberCollection)
        _CodeTypeMemberCollection.Clear()
    End Sub
End Class
