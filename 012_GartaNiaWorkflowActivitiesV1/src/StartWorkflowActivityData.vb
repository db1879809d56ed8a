' Adds a single WorkflowId to the ActivityData members; it is 0 until assigned or when it is
' absent from serialized data.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums


<Serializable()> _
<DataContract()> _
Public Class StartWorkflowActivityData
    Inherits ActivityData

    Private _WorkflowId As Integer
    <DataMember()> _
    Public Property WorkflowId() As Integer
        Get
            Return _WorkflowId
        End Get
        Set(ByVal value As Integer)
            _WorkflowId = value
        End Set
    End Property

End Class
