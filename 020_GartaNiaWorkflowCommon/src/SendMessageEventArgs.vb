' Passes the workflow instance id to the ExternalDataEventArgs base and exposes the given field
' array through Fields as the same array reference.
Imports System.Workflow.Activities

<Serializable()> _
Public Class SendMessageEventArgs
    Inherits ExternalDataEventArgs

    Public Sub New(ByVal instanceId As Guid, ByVal fields As IGartaNiaField())
        MyBase.New(instanceId)

        _Fields = fields
    End Sub

    Public ReadOnly Property Fields() As IGartaNiaField()
        Get
            Return _Fields
        End Get
    End Property
    Private _Fields() As IGartaNiaField

End Class
