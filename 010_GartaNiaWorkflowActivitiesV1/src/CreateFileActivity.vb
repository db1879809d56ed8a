' Workflow activity that creates a file record and publishes the new id as the createdObjectId
' system property. After the base BeforeExecute runs, FileName and FileDescription go through
' ApplyLocalTags, and NotificationEmail, if set, goes through ApplyLocalInformation.
' GetValidationErrors requires a name, a file type and, unless the path is relative, a location
' valid for Folder. AfterExecute parses ExecuteOnServerResult, and AddCode and RemoveCode manage
' the generated property through _CodeTypeMemberCollection.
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

<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "FolderClosed_16x16.png")>
<System.Workflow.ComponentModel.Compiler.ActivityValidatorAttribute(GetType(GartaniaActivityValidator))> Public Class CreateFileActivity
    Inherits AtomicActivity(Of CreateFileActivityData)
    Implements ICustomCodeContainer
    Private _CodeTypeMemberCollection As CodeTypeMemberCollection = New CodeTypeMemberCollection


    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()
        Data.FileName = ApplyLocalTags(Data.FileName)
        Data.FileDescription = ApplyLocalTags(Data.FileDescription)
        ' ApplyLocalInformation is called only when an email object is configured; it receives the
        ' object itself, and nothing is assigned back.
        If Data.NotificationEmail IsNot Nothing Then
            ApplyLocalInformation(Data.NotificationEmail)
        End If
    End Sub

    Public Overrides Function GetValidationErrors() As System.Workflow.ComponentModel.Compiler.ValidationError()
        Dim validationErrors As New List(Of System.Workflow.ComponentModel.Compiler.ValidationError)
        If String.IsNullOrEmpty(Data.FileName) Then
            validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("FileName"))
        End If
        ' A relative path skips the location check entirely; otherwise FileLocation must pass
        ' IsValid for the workflow's base table and the Folder table id.
        If Not Data.IsRelativePath AndAlso Not Data.FileLocation.IsValid(WorkflowBasedOnTableId, Fundamentals.Enums.TableId.Folder) Then
            validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("FileLocation"))
        End If
        ' A FileTypeId of 0 counts as no file type chosen.
        If Data.FileTypeId = 0 Then validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("FileTypeId"))

        Return validationErrors.ToArray()
    End Function

    Protected Overrides Sub AfterExecute()

        Dim createdID As Integer = 0
        ' Only a positive parsed id reaches SetActivitySystemProperty; a failed parse leaves
        ' createdID at 0.
        Integer.TryParse(ExecuteOnServerResult, createdID)
        If createdID > 0 Then
            SetActivitySystemProperty("createdObjectId", createdID)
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
