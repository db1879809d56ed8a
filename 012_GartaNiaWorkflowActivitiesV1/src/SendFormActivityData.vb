' Holds the settings for sending a form to users as a task: task type and list, subject and body,
' recipients, the form id, a due date, email notifications and a method string. Only
' EmailNotificationList is created on read; TaskRecipients and the string fields can be Nothing.
' The initializers on StartDate and Method take effect only when the object is constructed in
' code.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

#Region "SendFormActivityData"
<Serializable()> _
<DataContract()> _
Public Class SendFormActivityData
    Inherits ActivityData

    Private _TaskType As Integer
    <DataMember()> _
    Public Property TaskType() As Integer
        Get
            Return _TaskType
        End Get
        Set(ByVal value As Integer)
            _TaskType = value
        End Set
    End Property

    Private _TaskList As Integer
    <DataMember()> _
    Public Property TaskList() As Integer
        Get
            Return _TaskList
        End Get
        Set(ByVal value As Integer)
            _TaskList = value
        End Set
    End Property

    ''' <summary>
    ''' Captures the local clock when the object is built, not when the task is sent.
    ''' DataContractSerializer skips this initializer, so a deserialized instance keeps the
    ''' serialized value, or DateTime.MinValue if the member was absent.
    ''' </summary>
    Private _StartDate As DateTime = DateTime.Now
    <DataMember()> _
    Public Property StartDate() As DateTime
        Get
            Return _StartDate
        End Get
        Set(ByVal value As DateTime)
            _StartDate = value
        End Set
    End Property

    Private _TaskBody As String
    <DataMember()> _
    Public Property TaskBody() As String
        Get
            Return _TaskBody
        End Get
        Set(ByVal value As String)
            _TaskBody = value
        End Set
    End Property


    Private _TaskSubject As String
    <DataMember()> _
    Public Property TaskSubject() As String
        Get
            Return _TaskSubject
        End Get
        Set(ByVal value As String)
            _TaskSubject = value
        End Set
    End Property

    ''' <summary>
    ''' There is no fallback instance, unlike EmailNotificationList, so readers must check for
    ''' Nothing before walking the recipients.
    ''' </summary>
    Private _TaskRecipients As PublisherInformationList
    <DataMember()> _
    Public Property TaskRecipients() As PublisherInformationList
        Get
            Return _TaskRecipients
        End Get
        Set(ByVal value As PublisherInformationList)
            _TaskRecipients = value
        End Set
    End Property

    Private _FormId As Integer
    ''' <summary>
    ''' Browsable(False) keeps property grids that honor System.ComponentModel attributes from
    ''' listing FormId, so it is set from code rather than edited there.
    ''' </summary>
    <System.ComponentModel.Description("Form to be sent to user(s)")> _
    <System.ComponentModel.Browsable(False)> _
    <DataMember()> _
    Public Property FormId() As Integer
        Get
            Return _FormId
        End Get
        Set(ByVal value As Integer)
            _FormId = value
        End Set
    End Property

    ''' <summary>
    ''' The due date is stored as both an Integer and a String. Nothing here links the two, so
    ''' callers decide which one applies.
    ''' </summary>
    Private _DueDateValue As Integer
    <DataMember()> _
    Public Property DueDateValue() As Integer
        Get
            Return _DueDateValue
        End Get
        Set(ByVal value As Integer)
            _DueDateValue = value
        End Set
    End Property

    Private _DueDateString As String
    <DataMember()> _
    Public Property DueDateString() As String
        Get
            Return _DueDateString
        End Get
        Set(ByVal value As String)
            _DueDateString = value
        End Set
    End Property

    Private _EmailNotificationList As EmailNotificationList
    <DataMember()> _
    Public Property EmailNotificationList() As EmailNotificationList
        Get
            If _EmailNotificationList Is Nothing Then
                _EmailNotificationList = New EmailNotificationList()
            End If
            Return _EmailNotificationList
        End Get
        Set(ByVal value As EmailNotificationList)
            _EmailNotificationList = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as String.Empty on construction, but a deserialized instance that lacks this member
    ''' holds Nothing.
    ''' </summary>
    Private _Method As String = String.Empty
    <DataMember()> _
    Public Property Method() As String
        Get
            Return _Method
        End Get
        Set(ByVal value As String)
            _Method = value
        End Set
    End Property

End Class
#End Region
