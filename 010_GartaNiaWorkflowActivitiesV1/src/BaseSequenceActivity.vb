' Gives a sequence activity the same root-workflow access as the composite base. It adds
' case-insensitive reads of the named fields held by the root workflow. It also adds in-place
' preparation of an email before use. That preparation turns starter-based recipients into local
' user or library-group entries keyed by the starter's id, and substitutes tags in the subject and
' body through WorkflowRuntime.ApplyLocalTags.
Imports GartaNia.Workflow.Common
Imports GartaNia.Workflow.Common.Attributes
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports System.Workflow.ComponentModel
Imports System.ComponentModel
Imports System.Drawing


Public Class BaseSequenceActivity : Inherits System.Workflow.Activities.SequenceActivity : Implements IGartaNiaActivity
    Private _Workflow As SequentialWorkflowActivity
    Private _WorkflowRuntime As WorkflowRuntime

    ''' <summary>
    ''' Fault handling ends at once by reporting Closed.
    ''' </summary>
    Protected Overrides Function HandleFault(ByVal executionContext As System.Workflow.ComponentModel.ActivityExecutionContext, ByVal exception As System.Exception) As System.Workflow.ComponentModel.ActivityExecutionStatus
        Return ActivityExecutionStatus.Closed
    End Function

#Region " IActivity "
#Region " Properties "
    Public ReadOnly Property Workflow() As SequentialWorkflowActivity Implements IGartaNiaActivity.Workflow
        Get
            ' Only a SequentialWorkflowActivity root is cached. Any other root yields Nothing, and
            ' the tree is walked again on each call.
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
            ' One helper is created per activity on first access. It reads all values through this
            ' activity's Workflow.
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

#End Region
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region " Properties "
#Region " Fields "
    ''' <summary>
    ''' Returns an empty Integer? when no field of that name exists or the workflow carries no field
    ''' list. Otherwise it returns whatever the field itself reports.
    ''' </summary>
    Public Function GetFieldValueIntegerNullable(ByVal fieldName As String) As Integer?
        Dim gartaNiaField As GartaNiaField = GetFieldByName(fieldName)

        If gartaNiaField IsNot Nothing Then
            Return gartaNiaField.FieldValueInteger
        Else
            Return New Integer?()
        End If
    End Function
    ''' <summary>
    ''' Falls back to defaultValue both when the field is missing and when it exists but has no
    ''' integer value. For example, a missing field with the default of 0 yields 0.
    ''' </summary>
    Public Function GetFieldValueInteger(ByVal fieldName As String, Optional ByVal defaultValue As Integer = 0) As Integer
        Dim fieldValue As Integer? = GetFieldValueIntegerNullable(fieldName)
        If fieldValue.HasValue Then
            Return fieldValue.Value
        End If

        Return defaultValue
    End Function
    ''' <summary>
    ''' Returns Nothing for a missing field, so callers can tell "absent" apart from an empty
    ''' string.
    ''' </summary>
    Public Function GetFieldValueString(ByVal fieldName As String) As String
        Dim gartaNiaField As GartaNiaField = GetFieldByName(fieldName)

        If gartaNiaField IsNot Nothing Then
            Return gartaNiaField.FieldValueString
        Else
            Return Nothing
        End If
    End Function
#End Region
#End Region

#Region " Methods "
    Private Function GetParent(ByVal activity As Activity) As Activity
        If activity.Parent Is Nothing Then
            Return activity
        Else
            Return GetParent(activity.Parent)
        End If
    End Function

    ''' <summary>
    ''' Checks both the type and a non-Nothing field list, so GetFieldByName can enumerate without
    ''' further checks.
    ''' </summary>
    Private Shared Function HasWorkFlowFields(ByVal Workflow As Activity) As Boolean
        Return TypeOf (Workflow) Is SequentialWorkflowActivity AndAlso CType(Workflow, SequentialWorkflowActivity).GartaNiaFields IsNot Nothing
    End Function
    ''' <summary>
    ''' Matching compares lower-cased names, so "Amount" finds a field named "amount". The first
    ''' match in list order wins.
    ''' </summary>
    Private Function GetFieldByName(ByVal fieldName As String) As GartaNiaField
        If HasWorkFlowFields(Me.Workflow) Then
            For Each gartaNiaField As GartaNiaField In Me.Workflow.GartaNiaFields
                If gartaNiaField.FieldName.ToLower() = fieldName.ToLower() Then
                    Return gartaNiaField
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' A Nothing list is skipped. Each entry is rewritten in place.
    ''' </summary>
    Protected Sub ApplyLocalPublisherData(ByVal publisherInformationList As PublisherInformationList)
        If publisherInformationList Is Nothing Then Exit Sub

        For Each publisherInformation As PublisherInformation In publisherInformationList
            ApplyLocalPublisherData(publisherInformation)
        Next
    End Sub
    ''' <summary>
    ''' Only the two starter-based publisher types change. Each is turned into its local
    ''' counterpart, keyed by the starter's id as a string; a starter of 42 gives the identifier
    ''' "42". All other types are left untouched.
    ''' </summary>
    Protected Sub ApplyLocalPublisherData(ByVal publisherInformation As PublisherInformation)
        Select Case publisherInformation.PublisherType
            Case Fundamentals.Enums.Workflow.PublisherType.WorkFlowStarter
                publisherInformation.PublisherType = Fundamentals.Enums.Workflow.PublisherType.LocalGartaNiaUser
                publisherInformation.PublisherIdentifier = Me.WorkFlowStarter.ToString()
            Case Fundamentals.Enums.Workflow.PublisherType.WorkFlowStarterLibraryGroups
                publisherInformation.PublisherType = Fundamentals.Enums.Workflow.PublisherType.LocalGartaNiaLibraryGroups
                publisherInformation.PublisherIdentifier = Me.WorkFlowStarter.ToString()
        End Select
    End Sub

    ''' <summary>
    ''' Mutates the email it is given. A Nothing Subject or Body comes back as an empty string,
    ''' because ApplyLocalTags returns String.Empty for Nothing.
    ''' </summary>
    Protected Sub ApplyLocalInformation(ByVal gartaNiaEmail As GartaNiaEmail)
        ApplyLocalPublisherData(gartaNiaEmail.To)
        ApplyLocalPublisherData(gartaNiaEmail.Cc)
        ApplyLocalPublisherData(gartaNiaEmail.Bcc)

        gartaNiaEmail.Subject = ApplyLocalTags(gartaNiaEmail.Subject)
        gartaNiaEmail.Body = ApplyLocalTags(gartaNiaEmail.Body)
    End Sub

    ''' <summary>
    ''' Always returns the fixed text "...", whatever the state of the activity.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "..."
    End Function
#End Region

End Class
