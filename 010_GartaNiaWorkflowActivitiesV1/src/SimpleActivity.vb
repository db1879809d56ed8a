' Abstract base that names each activity after its concrete type and keeps state that subclasses
' share. This state is the execution State, which SendFormActivity switches between normal and
' postponed flow, plus the IsNew flag and an event number. EventNumber reads -1 until a
' non-Nothing value is first set, which clears IsNew. GetValidationErrors returns no errors unless
' overridden.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Serialization
Imports GartaNia.Workflow.Common

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Designer(GetType(CustomActivityDesigner))> _
Public MustInherit Class SimpleActivity
    Inherits BaseSequenceActivity

#Region "Constructor"

    ''' <summary>
    ''' Name defaults to the concrete subclass's type name; for example, a new SendFormActivity is
    ''' named SendFormActivity.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeComponent()
        Me.CanModifyActivities = True
        Me.Name = Me.GetType().Name
        Me.CanModifyActivities = False
    End Sub

#End Region

#Region "Public members"

    ''' <summary>
    ''' Starts in NormalFlow; subclasses move it to postponed states and branch on it.
    ''' </summary>
    Private _State As ActivityExecutionState = ActivityExecutionState.NormalFlow
    ''' <summary>
    ''' Stays True until EventNumber is first given a non-Nothing value. While True, EventNumber
    ''' reads -1 whatever is stored.
    ''' </summary>
    Private _IsNew As Boolean = True
    Private _EventNumber As Integer?

    <Browsable(False)> _
    Public Property State() As ActivityExecutionState
        Get
            Return _State
        End Get

        Set(ByVal value As ActivityExecutionState)
            _State = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get

        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property
    <Browsable(False)> _
    <Obsolete("HandleActivity property has been obsolete in scope of 22669 task", False)> _
    Protected Overridable ReadOnly Property HandleActivity() As HandleActivityType
        Get
            Return HandleActivityType.GetGartaNiaData
        End Get
    End Property
    <Browsable(False)> _
    <Obsolete("UseExecuteCodeActivity property has been obsolete in scope of 22669 task", False)> _
    Protected Overridable ReadOnly Property UseExecuteCodeActivity() As Boolean
        Get
            Return True
        End Get
    End Property
    <Browsable(False)> _
    <Obsolete("UseExecuteLogCodeActivity property has been obsolete in scope of 22669 task", False)> _
    Protected Overridable ReadOnly Property UseExecuteLogCodeActivity() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Empty by default; subclasses add one entry per failed rule.
    ''' </summary>
    Public Overridable Function GetValidationErrors() As ValidationError()
        Return New ValidationError() {}
    End Function

    ''' <summary>
    ''' This property indicates the workflow workflowMap number
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(-1)> _
    Public Overridable Property EventNumber() As Integer?
        Get
            If Not Me.IsNew Then
                Return _EventNumber
            Else
                Return -1
            End If
        End Get
        Set(ByVal value As Integer?)
            ' Nothing is ignored and leaves IsNew unchanged. Any other value clears IsNew, and
            ' values above 999 throw. Negative values are accepted.
            If value IsNot Nothing Then
                Me.IsNew = False
                If value > 999 Then
                    Throw New System.ArgumentOutOfRangeException("EventNumber")
                End If
                _EventNumber = value
            End If
        End Set
    End Property

    Public Enum HandleActivityType
        None = 0
        GetGartaNiaData = 1
        WakeMeUp = 2
    End Enum

#End Region

    ''' <summary>
    ''' Finds this activity among the parent's children, or the child containing it within three
    ''' levels, and looks at the very next child. A BaseSequenceActivity other than SendFormActivity
    ''' yields its EventNumber, and a WhileActivity is searched from its first child. Anything else,
    ''' or no next child, gives -1. For example, children [this, an activity numbered 4] give 4.
    ''' </summary>
    Private Function GetNextNumberForParent(ByVal parent As CompositeActivity, Optional ByVal skipFind As Boolean = False) As Integer?
        If (parent IsNot Nothing) Then
            Dim enumerator As IEnumerator(Of Activity)
            Dim find As Boolean = skipFind
            Try
                enumerator = parent.Activities.GetEnumerator
                While enumerator.MoveNext
                    Dim activity As Activity = enumerator.Current
                    If find Then
                        If (TypeOf activity Is BaseSequenceActivity) AndAlso (Not (TypeOf activity Is SendFormActivity)) Then
                            Return CType(activity, SimpleActivity).EventNumber
                        End If
                        If (TypeOf activity Is WhileActivity) Then
                            Return Me.GetNextNumberForParent(CType(activity, WhileActivity), True)
                        End If
                        Return New Integer?(-1)
                    End If
                    ' Children that neither are this activity nor contain it are passed over. The
                    ' first match sets find, so the following child decides the result.
                    If Not activity.Equals(Me) AndAlso Not Me.IfActivityIsParent(Me, activity) Then
                        Continue While
                    End If
                    find = True
                End While
            Finally
                If (enumerator IsNot Nothing) Then
                    enumerator.Dispose()
                End If
            End Try
        End If
        Return New Integer?(-1)
    End Function

    ''' <summary>
    ''' Looks only up to three ancestor levels. For example, it is true when possibleParent is the
    ''' grandparent of possibleChild and false when it is four levels up.
    ''' </summary>
    Private Function IfActivityIsParent(ByVal possibleChild As Activity, ByVal possibleParent As Activity) As Boolean
        Dim re As Boolean = False
        If (possibleChild.Parent IsNot Nothing) Then
            re = possibleChild.Parent Is possibleParent
            If (Not re AndAlso possibleChild.Parent.Parent IsNot Nothing) Then
                re = possibleChild.Parent.Parent Is possibleParent
                If (Not re AndAlso possibleChild.Parent.Parent.Parent IsNot Nothing) Then
                    re = possibleChild.Parent.Parent.Parent Is possibleParent
                End If
            End If
        End If
        Return re
    End Function
End Class
