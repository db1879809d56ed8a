' Workflow designer surface whose single current instance lives in a shared field.
' InitializeNewInstance sets that field and CleanupOldSurface clears it, and the shared helpers
' read tags and form field names through it. Activities added in the matching mode go into a
' pending list. Those implementing IGartaNiaEventActivity get a unique event number, and
' custom-code containers get the surface's code declaration attached. RemoveActivity reverses all
' three steps. Without a current instance, tags live in a shared fallback list managed by AddTag
' and ClearTags.
Imports System.Drawing
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Workflow.ComponentModel.Design

Imports System.Workflow.ComponentModel

Imports GartaNia.Fundamentals.Enums.SystemFields
Imports GartaNia.Workflow.Common
Imports System.Workflow.ComponentModel.Compiler
Imports GartaNia.Fundamentals.Model

''' <summary>
''' Workflow Designer surface for use on GartaNia forms
''' </summary>
Public Class WorkflowSurface
    Inherits GartaNia.Workflow.Common.WorkflowSurfaceBase

#Region "Public Properties and Functions"
    ''' <summary>
    ''' Returns a list of the fieldnames
    ''' </summary>
    Public Shared Function GetActiveFieldNameList(provider As Provider) As List(Of String)
        ' Returns an empty list when no surface is current. Otherwise it gathers field names from
        ' the forms of every SendFormActivity on the surface.
        Dim fieldNameList As New List(Of String)

        If Not CurrentDesignerInstance Is Nothing Then
            For Each activity As IGartaNiaEventActivity In CurrentDesignerInstance.EventNumberToActivityDictionary.Values
                If TypeOf activity Is GartaNia.Workflow.ActivitiesV1.SendFormActivity Then
                    Dim sendFormActivity As GartaNia.Workflow.ActivitiesV1.SendFormActivity = CType(activity, GartaNia.Workflow.ActivitiesV1.SendFormActivity)
                    ' Activities with no chosen form (FormId zero or below) contribute nothing.
                    If sendFormActivity.Data.FormId > 0 Then
                        ' Each form's fields are loaded once and then served from the cache. The
                        ' cache is recreated for every new surface.
                        If Not _FormIdToFormFieldsDictionary.ContainsKey(sendFormActivity.Data.FormId) Then
                            _FormIdToFormFieldsDictionary.Add(sendFormActivity.Data.FormId, MetaForms.Field.LoadByFormIdToDictionary(provider, sendFormActivity.Data.FormId))
                        End If

                        For Each fieldName In _FormIdToFormFieldsDictionary(sendFormActivity.Data.FormId).Keys()
                            ' Keeps each name only once when several forms share a field.
                            If Not fieldNameList.Contains(fieldName) Then
                                fieldNameList.Add(fieldName)
                            End If
                        Next ' fieldName
                    End If
                End If
            Next ' Activity
        End If

        Return fieldNameList
    End Function

#End Region

#Region "Constants and variables"

    Private Shared _NewTags As List(Of String)
    Private Shared Property NewTags As List(Of String)
        Set(value As List(Of String))
            _NewTags = value
        End Set
        Get
            Return _NewTags
        End Get
    End Property

    Shared Sub New()
        ' Creates the fallback list before any shared member is used, so AddTag and ClearTags
        ' never see Nothing.
        NewTags = New List(Of String)
    End Sub

    Public Shared Function GetWorkflowTags() As List(Of String)
        If Not CurrentDesignerInstance Is Nothing Then
            ' Once a surface is current, tags come from its code declaration. NewTags is then
            ' ignored, even though AddTag still writes to it.
            Return CurrentDesignerInstance.TagList
        Else
            Return NewTags
        End If
    End Function

    Public Shared Sub AddTag(tag As String)
        NewTags.Add(tag)
    End Sub

    Public Shared Sub ClearTags()
        NewTags.Clear()
    End Sub

    Public Shared CurrentDesignerInstance As WorkflowSurface
    Private Shared _FormIdToFormFieldsDictionary As Dictionary(Of Integer, GartaNiaDictionary(Of String, MetaForms.Field))

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Both constructors are private, so InitializeNewInstance is the way to create a surface.
    ''' </summary>
    Private Sub New(customCodeTypeDeclaration As CustomCodeTypeDeclaration)
        _CustomCodeTypeDeclaration = customCodeTypeDeclaration
    End Sub

    Private Sub New()

    End Sub

    Public Shared Function InitializeNewInstance(customCodeTypeDeclaration As CustomCodeTypeDeclaration) As WorkflowSurface
        CurrentDesignerInstance = New WorkflowSurface(customCodeTypeDeclaration)
        ' The new surface is also published through SharedInstances.IWorkflowSurface.
        SharedInstances.IWorkflowSurface = CurrentDesignerInstance

        _FormIdToFormFieldsDictionary = New Dictionary(Of Integer, GartaNiaDictionary(Of String, MetaForms.Field))

        Return CurrentDesignerInstance
    End Function

    Public Shared Sub CleanupOldSurface()
        ' Only the shared field is cleared. SharedInstances.IWorkflowSurface and the form-field
        ' cache keep their values.
        CurrentDesignerInstance = Nothing
    End Sub

    Public Overrides Sub AddActivity(activity As System.Workflow.ComponentModel.Activity, isDesignerMode As Boolean)
        ' Calls whose mode flag differs from the surface's mode are ignored. Until
        ' StartDesignerMode runs, only calls passing False are processed.
        If isDesignerMode <> _IsDesignerMode Then
            Return
        End If

        If activity Is Nothing Then
            Return
        End If

        If _NotProcessedActivities.Contains(activity) Then
            ' Re-adding a known activity first undoes its registration and code, so it ends up
            ' once in the list and its code is attached once.
            RemoveActivity(activity)
        End If

        _NotProcessedActivities.Add(activity)

        RegisterActivityWithEvent(activity)

        If Not _CustomCodeTypeDeclaration Is Nothing _
         AndAlso TypeOf activity Is GartaNia.Workflow.ActivitiesV1.ICustomCodeContainer Then
            CType(activity, GartaNia.Workflow.ActivitiesV1.ICustomCodeContainer).AddCode(_CustomCodeTypeDeclaration)
        End If
    End Sub

    Public Sub RefreshActivity(activity As System.Workflow.ComponentModel.Activity)
        RemoveActivity(activity)
        ' Re-adding passes True, so outside designer mode the activity is removed but not added
        ' back.
        AddActivity(activity, True)
    End Sub

    Public Sub RemoveActivity(activity As System.Workflow.ComponentModel.Activity)
        If _NotProcessedActivities.Contains(activity) Then
            _NotProcessedActivities.Remove(activity)
        End If

        ' The event number is released before any attached code is removed.
        UnregisterActivityWithEvent(activity)


        If Not _CustomCodeTypeDeclaration Is Nothing _
         AndAlso TypeOf activity Is GartaNia.Workflow.ActivitiesV1.ICustomCodeContainer Then
            CType(activity, GartaNia.Workflow.ActivitiesV1.ICustomCodeContainer).RemoveCode(_CustomCodeTypeDeclaration)
        End If
    End Sub

    Public ReadOnly Property TagList As List(Of String)
        Get
            ' Reads tags from the code declaration passed to InitializeNewInstance.
            Return _CustomCodeTypeDeclaration.TagList
        End Get
    End Property

    Private _EventNumberToActivityDictionary As Dictionary(Of Integer?, IGartaNiaEventActivity) = Nothing

    Public ReadOnly Property EventNumberToActivityDictionary As Dictionary(Of Integer?, IGartaNiaEventActivity)
        Get
            ' Created on first use, so the dictionary is never Nothing.
            If _EventNumberToActivityDictionary Is Nothing Then
                _EventNumberToActivityDictionary = New Dictionary(Of Integer?, IGartaNiaEventActivity)
            End If
            Return _EventNumberToActivityDictionary
        End Get
    End Property

    Public Function GetUsedEventNumbers() As List(Of Integer?)
        Dim result As New List(Of Integer?)
        ' A copy of the keys, so callers can change the list without touching the registrations.
        result.AddRange(EventNumberToActivityDictionary.Keys)
        Return result
    End Function

    Private Sub RegisterActivityWithEvent(activity As System.Workflow.ComponentModel.Activity)
        If Not TypeOf activity Is IGartaNiaEventActivity Then
            Return
        End If

        Dim eventWrapper As IGartaNiaEventActivity = CType(activity, IGartaNiaEventActivity)

        ' Skips only when the activity is already registered and its current number is a used key.
        ' Otherwise it gets a fresh free number, which replaces whatever number it carried.
        If EventNumberToActivityDictionary.ContainsValue(eventWrapper) _
         AndAlso EventNumberToActivityDictionary.ContainsKey(eventWrapper.EventNumber) Then
            Return
        End If

        eventWrapper.EventNumber = GetEventNumber(eventWrapper)
        EventNumberToActivityDictionary.Add(eventWrapper.EventNumber, eventWrapper)
    End Sub

    Public Function GetEventNumber(activity As IGartaNiaEventActivity) As Integer
        Dim usedNumbers As New List(Of Integer)
        For Each activityNumber In EventNumberToActivityDictionary.Keys
            usedNumbers.Add(CInt(activityNumber))
        Next

        ' With no registered numbers, the first event number is 0.
        If usedNumbers Is Nothing OrElse usedNumbers.Count < 1 Then
            Return 0
        End If

        usedNumbers.Sort()
        ' If 0 is free, it is returned before any gap search.
        If usedNumbers(0) <> 0 Then
            Return 0
        End If

        Dim index As Integer
        For index = 0 To usedNumbers.Count - 1
            ' Walks the sorted numbers while each next one follows directly. It returns one past
            ' the last number of that run. Example: {0,1,2,5} returns 3, and {0,1,2} also returns
            ' 3.
            If index < usedNumbers.Count - 1 AndAlso usedNumbers(index + 1) - usedNumbers(index) <= 1 Then
                Continue For
            End If
            Return usedNumbers(index) + 1
        Next


        Return 0
    End Function

    Public Sub UnregisterActivityWithEvent(activity As System.Workflow.ComponentModel.Activity)
        If Not TypeOf activity Is IGartaNiaEventActivity Then
            Return
        End If

        ' An activity whose number is not registered is ignored.
        If Not EventNumberToActivityDictionary.ContainsKey(CType(activity, IGartaNiaEventActivity).EventNumber) Then
            Return
        End If

        ' The entry is removed only if it maps to this very activity (reference check), so another
        ' activity registered under that number keeps it.
        If EventNumberToActivityDictionary(CType(activity, IGartaNiaEventActivity).EventNumber) Is activity Then
            EventNumberToActivityDictionary.Remove(CType(activity, IGartaNiaEventActivity).EventNumber)
        End If
    End Sub

    Public Overrides Sub StartDesignerMode()
        ' Nothing in this class sets the flag back to False.
        _IsDesignerMode = True
    End Sub
#End Region

#Region "Private members"
    ''' <summary>
    ''' Activities currently added to the surface. AddActivity and RemoveActivity keep each one in
    ''' the list at most once.
    ''' </summary>
    Private _NotProcessedActivities As New List(Of System.Workflow.ComponentModel.Activity)

    Private _CustomCodeTypeDeclaration As CustomCodeTypeDeclaration

    Private _IsDesignerMode As Boolean = False

#End Region

End Class
