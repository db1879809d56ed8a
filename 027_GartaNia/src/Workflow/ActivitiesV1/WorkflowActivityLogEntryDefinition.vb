' Pairs log text with the table level it is tracked at, both as data-contract members.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums

Namespace Workflow.ActivitiesV1
    <Serializable>
    <DataContract>
    Public Class WorkflowActivityLogEntryDefinition

        ''' <summary>
        ''' Data-contract deserialization runs no field initializers, so a payload without
        ''' TrackingLevel leaves the enum's zero value, not Workflow.
        ''' </summary>
        Private _TrackingLevel As TableId = TableId.Workflow
        <DataMember()>
        Public Property TrackingLevel() As TableId
            Get
                Return _TrackingLevel
            End Get
            Set(ByVal value As TableId)
                _TrackingLevel = value
            End Set
        End Property

        Private _Text As String
        <DataMember()>
        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
            End Set
        End Property

    End Class
End Namespace
