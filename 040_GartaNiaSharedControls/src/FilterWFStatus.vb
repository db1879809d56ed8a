' Holds an optional workflow status for filtering, where IsEmpty marks that no status was chosen.
Imports System.Workflow.Runtime
Public Class FilterWFStatus

    Public Sub New()
        _IsEmpty = True
    End Sub

    ''' <summary>
    ''' Supplying a status always yields a non-empty filter.
    ''' </summary>
    Public Sub New(ByVal status As WorkflowStatus)
        _IsEmpty = True
        _WorkflowStatus = status
        _IsEmpty = False
    End Sub

    Private _IsEmpty As Boolean = True

    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return _IsEmpty
        End Get
    End Property

    Private _WorkflowStatus As WorkflowStatus
    Public ReadOnly Property WorkflowStatus() As WorkflowStatus
        Get
            Return _WorkflowStatus
        End Get
    End Property

End Class
