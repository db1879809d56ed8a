' Gives a composite workflow activity access to the run data of the workflow it sits in. The
' activity finds that workflow by walking up to the root of the activity tree. It creates one
' WorkflowRuntime helper for itself on first use. The protected members then pass reads of record,
' table, starter and version data, tag substitution and property writes through to that helper.
' The helper in turn reads everything from the root workflow object.
Imports GartaNia.Workflow.Common
Imports GartaNia.Workflow.Common.Attributes
Imports System.Workflow.ComponentModel
Imports System.ComponentModel
Imports System.Drawing


Public Class BaseCompositeActivity : Inherits CompositeActivity : Implements IGartaNiaActivity
    Private _Workflow As SequentialWorkflowActivity
    Private _WorkflowRuntime As WorkflowRuntime

    ''' <summary>
    ''' Fault handling ends at once by reporting Closed, instead of deferring to the base
    ''' implementation.
    ''' </summary>
    Protected Overrides Function HandleFault(ByVal executionContext As System.Workflow.ComponentModel.ActivityExecutionContext, ByVal exception As System.Exception) As System.Workflow.ComponentModel.ActivityExecutionStatus
        Return ActivityExecutionStatus.Closed
    End Function

#Region " IActivity "
#Region " Properties "
    Public ReadOnly Property Workflow() As SequentialWorkflowActivity Implements IGartaNiaActivity.Workflow
        Get
            ' The root is cached only when it is a SequentialWorkflowActivity. Otherwise Nothing
            ' is returned and the tree is walked again on the next call.
            If _Workflow Is Nothing Then
                Dim o As Activity = GetParent(Me)
                If TypeOf (o) Is SequentialWorkflowActivity Then
                    _Workflow = CType(o, SequentialWorkflowActivity)
                End If
            End If
            Return _Workflow
        End Get
    End Property

    Public ReadOnly Property ActivityName() As String Implements IGartaNiaActivity.ActivityName
        Get
            Return MyBase.Name
        End Get
    End Property

    <Browsable(False), Xml.Serialization.XmlIgnore(), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected ReadOnly Property WorkflowRuntime() As WorkflowRuntime
        Get
            ' Created lazily and kept for the life of this activity. It is handed Me, so every
            ' value it gives is read through this activity's Workflow property.
            If _WorkflowRuntime Is Nothing Then
                _WorkflowRuntime = New WorkflowRuntime(CType(Me, IGartaNiaActivity))
            End If
            Return _WorkflowRuntime
        End Get
    End Property

    Public ReadOnly Property WorkflowBasedOnTableId() As Integer Implements IGartaNiaActivity.WorkflowBasedOnTableId
        Get
            Return WorkflowRuntime.WorkflowBasedOnTableId
        End Get
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' This and the following members only forward to the WorkflowRuntime helper, which is created
    ''' on first use.
    ''' </summary>
    Protected Function ApplyLocalTags(ByVal text As String) As String
        Return WorkflowRuntime.ApplyLocalTags(text)
    End Function

    Protected ReadOnly Property RecordId() As Integer
        Get
            Return WorkflowRuntime.RecordId
        End Get
    End Property

    Protected ReadOnly Property TableId() As Integer
        Get
            Return WorkflowRuntime.TableId
        End Get
    End Property

    Protected ReadOnly Property WorkFlowStarter() As Integer
        Get
            Return WorkflowRuntime.WorkFlowStarter
        End Get
    End Property

    Protected ReadOnly Property WorkFlowStarterName() As String
        Get
            Return WorkflowRuntime.WorkFlowStarterName
        End Get
    End Property

    Protected ReadOnly Property WorkflowVersionId() As Integer
        Get
            Return WorkflowRuntime.WorkflowVersionId
        End Get
    End Property


    Protected Sub SetActivitySystemProperty(ByVal propertyName As String, ByVal value As Object)
        WorkflowRuntime.SetActivitySystemProperty(propertyName, value)
    End Sub

    ''' <summary>
    ''' Recurses until an activity has no Parent. For example, a child of a sequence inside a
    ''' workflow returns the workflow, and a parentless activity returns itself.
    ''' </summary>
    Private Function GetParent(ByVal activity As Activity) As Activity
        If activity.Parent Is Nothing Then
            Return activity
        Else
            Return GetParent(activity.Parent)
        End If
    End Function
#End Region
#End Region
End Class
