' Wraps one workflow instance from the SQL tracking store, plus an optional model Workflow, for
' display in the workflow list. Name, tooltip header and tooltip body fall back to the tracked
' workflow type when no model Workflow is attached. RefreshTrackingInformation reloads the tracked
' instance by its Guid and also reloads the model workflow. DeleteTrackingInformation removes the
' record through TrackingDBFunctions by its internal numeric id. Items sort by that internal id.
Imports System.Workflow.Runtime.Tracking
Imports System.Workflow.Runtime
Imports GartaNia.Fundamentals.Model.Workflow
Imports System.Workflow.ComponentModel

''' <summary>
''' This class can store Workflow and SQLTrackingWorkflowInstance information for displaying in the Workflow listview.
''' </summary>
Public Class DisplayWorkflowItem
    Implements IComparable(Of DisplayWorkflowItem)

#Region "Public functions and properties"

    Public Sub New(sqlTrackingWorkflowInstance As SqlTrackingWorkflowInstance, workflow As Fundamentals.Model.Workflow.Workflow)
        _SqlTrackingWorkflowInstance = sqlTrackingWorkflowInstance
        _Workflow = workflow
    End Sub

    ''' <summary>
    ''' ID
    ''' </summary>
    Public ReadOnly Property Id As String
        Get
            Return _SqlTrackingWorkflowInstance.WorkflowInstanceInternalId.ToString
        End Get
    End Property


    ''' <summary>
    ''' Default icon
    ''' </summary>
    Public ReadOnly Property ItemImage As Bitmap
        Get
            Return My.Resources.Gear_16x16
        End Get
    End Property

    ''' <summary>
    ''' workflow name
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            ' With no model workflow, the full name of the tracked type is shown. Otherwise the
            ' model name is shown with the build text from GetBuildVersion.
            If _Workflow Is Nothing Then
                Return _SqlTrackingWorkflowInstance.WorkflowType.ToString
            Else
                Return String.Format("{0} (build {1})", _Workflow.Name, GetBuildVersion)
            End If
        End Get
    End Property

    Public Function GetBuildVersion() As String
        ' Needs a model workflow. It returns the type name from six characters past the end of the
        ' GUID text. Example: GUID found at index 3 with length 36 gives a substring starting at
        ' 45. If the GUID is absent, IndexOf gives -1 and the start becomes the GUID length plus
        ' 5.
        Return _SqlTrackingWorkflowInstance.WorkflowType.Name.Substring(_SqlTrackingWorkflowInstance.WorkflowType.Name.IndexOf(_Workflow.GUID) + _Workflow.GUID.Length + 6)
    End Function

    Public ReadOnly Property StatusString As String
        Get
            Return _SqlTrackingWorkflowInstance.Status.ToString
        End Get
    End Property

    Public ReadOnly Property Status As WorkflowStatus
        Get
            Return _SqlTrackingWorkflowInstance.Status
        End Get
    End Property

    Public ReadOnly Property InstanceId As Guid
        Get
            Return _SqlTrackingWorkflowInstance.WorkflowInstanceId
        End Get
    End Property

    Public ReadOnly Property WorkflowDefinition As Activity
        Get
            Return _SqlTrackingWorkflowInstance.WorkflowDefinition
        End Get
    End Property

    Public ReadOnly Property WorkflowInstanceInternalId As Long
        Get
            Return _SqlTrackingWorkflowInstance.WorkflowInstanceInternalId
        End Get
    End Property

    Public Sub RefreshTrackingInformation()
        ' InstanceId is read from the old instance before the field is replaced. If the record no
        ' longer exists, the field becomes Nothing and the exception is thrown only after the
        ' model workflow has been reloaded.
        _SqlTrackingWorkflowInstance = TrackingDBFunctions.GetWorkflow(InstanceId)
        If Not _Workflow Is Nothing Then
            _Workflow.Reload()
        End If
        If _SqlTrackingWorkflowInstance Is Nothing Then
            Throw New Exception("Record doesn't exist")
        End If
    End Sub

    Public Sub DeleteTrackingInformation()
        ' Deletion uses the internal numeric id, not the instance Guid. This item keeps its
        ' in-memory data afterwards.
        GartaNia.SharedControls.TrackingDBFunctions.DeleteWorkflowInstance(WorkflowInstanceInternalId)
    End Sub

    Public Function CompareTo(ByVal other As DisplayWorkflowItem) As Integer _
                        Implements IComparable(Of DisplayWorkflowItem).CompareTo
        ' Orders items ascending by internal tracking id. The other item must not be Nothing.
        Return _SqlTrackingWorkflowInstance.WorkflowInstanceInternalId.CompareTo(other._SqlTrackingWorkflowInstance.WorkflowInstanceInternalId)
    End Function


    Public Function GetTooltipeBody() As String
        ' Builds HTML-style tooltip markup. With a model workflow it adds the name and shows
        ' TableId under the label Object type.
        If _Workflow Is Nothing Then
            Return String.Format("<B>Id:</B> {0}<BR> Started {1}", _SqlTrackingWorkflowInstance.WorkflowInstanceId.ToString, _SqlTrackingWorkflowInstance.Initialized.ToString)
        Else
            Return String.Format("<b>Name:</b> {0}<BR> <b>Id:</b> {1}<BR> Started {2}<BR> Object type: {3}", _Workflow.Name, _SqlTrackingWorkflowInstance.WorkflowInstanceId.ToString, _SqlTrackingWorkflowInstance.Initialized.ToString, _Workflow.TableId.ToString)
        End If
    End Function

    ''' <summary>
    ''' tooltip header
    ''' </summary>
    Public Function GetTooltipeHeader() As String
        ' Uses the same fallback as Name, but without the build text.
        If _Workflow Is Nothing Then
            Return "<B>" & _SqlTrackingWorkflowInstance.WorkflowType.ToString & "</B>"
        Else
            Return "<B>" & _Workflow.Name & "</B>"
        End If
    End Function


#End Region

#Region "Private members"
    Private _SqlTrackingWorkflowInstance As SqlTrackingWorkflowInstance
    Private _Workflow As Fundamentals.Model.Workflow.Workflow

#End Region

End Class
