' Creates a document from a template on the server. BeforeExecute resolves local tags and
' information in the name, emails and publisher before the base class serializes Data.
' AfterExecute reads the new document's id from the server result, whether that result came back
' directly or later through the queue. AddCode and RemoveCode keep a generated documentId property
' in step with the activity, and validation requires a template, a valid location and a status.
Imports GartaNia.Fundamentals.Enums
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.CodeDom
Imports GartaNia.Workflow.Common
Imports GartaNia.Workflow.Common.ExtensionMethods


<System.Workflow.ComponentModel.Compiler.ActivityValidator(GetType(GartaniaActivityValidator))>
<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "DocumentFromTemplate_16x16.png")>
Public Class CreateDocumentFromTemplateActivity
    Inherits AtomicActivity(Of CreateDocumentFromTemplateActivityData)
    Implements ICustomCodeContainer

    Dim _CodeTypeMemberCollection As New CodeTypeMemberCollection

    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()

        Data.DocumentName = ApplyLocalTags(Data.DocumentName)
        ' Either email may be absent, so only the ones that are set get local information applied.
        If Data.DocumentEmail IsNot Nothing Then ApplyLocalInformation(Data.DocumentEmail)
        If Data.NotificationEmail IsNot Nothing Then ApplyLocalInformation(Data.NotificationEmail)

        ApplyLocalPublisherData(Data.DocumentPublisher)
    End Sub

    Protected Overrides Sub AfterExecute()
        MyBase.AfterExecute()

        ' TryParse sets CreatedDocumentId to 0 for a missing or non-numeric result: "42" gives 42,
        ' while "" gives 0 and skips the next step.
        Int32.TryParse(ExecuteOnServerResult, Data.CreatedDocumentId)

        If Data.CreatedDocumentId > 0 Then
            WorkflowRuntime.SetActivitySystemProperty("documentId", Data.CreatedDocumentId.ToString())
        End If
    End Sub

    Public Sub AddCode(codeTypeDeclaration As CustomCodeTypeDeclaration) Implements ICustomCodeContainer.AddCode
        ' The added members are kept so that RemoveCode deletes exactly these and no others.
        _CodeTypeMemberCollection.AddRange(codeTypeDeclaration.AddActivityProperty(Name, "documentId", GetType(String)))
    End Sub

    Public Sub RemoveCode(codeTypeDeclaration As CustomCodeTypeDeclaration) Implements ICustomCodeContainer.RemoveCode
        codeTypeDeclaration.DeleteMemberList(_CodeTypeMemberCollection)
        ' Clearing after deletion stops a later RemoveCode from deleting the same members again.
        _CodeTypeMemberCollection.Clear()
    End Sub

    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim errors As New List(Of ValidationError)

        ' Comparing with Nothing tests against the default value of the property's type.
        If Data.DocumentTemplateId = Nothing Then errors.Add(ValidationError.GetNotSetValidationError("DocumentTemplateId"))
        If Not Data.DocumentLocation.IsValid(WorkflowBasedOnTableId, GartaNia.Fundamentals.Enums.TableId.Documents) Then errors.Add(ValidationError.GetNotSetValidationError("DocumentLocation"))
        If Data.DocumentStatusId = Nothing Then errors.Add(ValidationError.GetNotSetValidationError("DocumentStatusId"))

        Return errors.ToArray()
    End Function
End Class
