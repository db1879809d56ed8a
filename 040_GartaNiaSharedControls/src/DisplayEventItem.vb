Imports System.Workflow.Runtime.Tracking
Imports System.Workflow.Runtime
''' <summary>
''' This class can store the event information extracted from a ActivityTrackingRecord for displaying in the detail view.
''' </summary>
Public Class DisplayEventItem

#Region "Public methods and properties"
    Public Sub New(activityTrackingRecord As ActivityTrackingRecord)
        _ActivityTrackingRecord = activityTrackingRecord
    End Sub

    ''' <summary>
    ''' id
    ''' </summary>
    Public ReadOnly Property Id As Integer
        Get
            Return _ActivityTrackingRecord.EventOrder
        End Get
    End Property

    ''' <summary>
    ''' The "path" of the activity
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return _ActivityTrackingRecord.QualifiedName
        End Get
    End Property

    ''' <summary>
    ''' The current status of the activity
    ''' </summary>
    Public ReadOnly Property Status As String
        Get
            Return _ActivityTrackingRecord.ExecutionStatus.ToString
        End Get
    End Property

    Public ReadOnly Property EventDateTime As DateTime
        Get
            Return _ActivityTrackingRecord.EventDateTime
        End Get
    End Property

    Public Sub Update(activityTrackingRecord As ActivityTrackingRecord)
        _ActivityTrackingRecord = activityTrackingRecord
    End Sub
#End Region

#Region "Private members"
    Private _ActivityTrackingRecord As ActivityTrackingRecord
#End Region

End Class
