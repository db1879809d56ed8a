' Shared base for publish and unpublish activities to external sites. Each subclass supplies only
' the site type and the action, which BeforeExecute copies into Data with the tag-resolved path
' before the base class serializes and sends it.
Imports GartaNia.Fundamentals.Model.Enums
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports System.Workflow.ComponentModel.Compiler

Public MustInherit Class ExternalPublishActivityBase
    Inherits AtomicActivity(Of ExternalPublishActivityData)

    Public MustOverride ReadOnly Property ExternalPublishSiteType As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSiteType
    Public MustOverride ReadOnly Property ExternalPublishActionType As ExternalPublishActivityData.ExternalPublishActionType

    ''' <summary>
    ''' Execute operations before the data is serialized
    ''' </summary>
    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()

        Data.ActionType = ExternalPublishActionType
        Data.ExternalPublishSiteType = ExternalPublishSiteType
        ' AbsolutePath is left unchanged, so its tags are resolved afresh on each execution.
        Data.ResolvedAbsolutePath = ApplyLocalTags(Data.AbsolutePath)
    End Sub

    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim errors As New List(Of ValidationError)

        ' A site id of 0 means no configured site, so a target URL is then required.
        If Data.ExternalPublishSiteId = 0 AndAlso String.IsNullOrEmpty(Data.TargetSiteUrl) Then errors.Add(ValidationError.GetNotSetValidationError("TargetSiteUrl"))
        If String.IsNullOrEmpty(Data.AbsolutePath) Then errors.Add(ValidationError.GetNotSetValidationError("AbsolutePath"))

        Return errors.ToArray()
    End Function
End Class
