' A serializable data contract carrying criteria for filtering workflow instances. It holds a
' table, an instance state and a workflow id. It also holds two date ranges, for when instances
' were started and completed, each made of an interval constant plus from and to dates. It also
' keeps shared XML writer settings, built once on first read.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.SearchFilter
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Enums

<Serializable, Runtime.Serialization.DataContract> _
Public Class WorkflowInstanceFilter

#Region " Constructors "

    ''' <summary>
    ''' Sets every criterion explicitly. The property initializers for the two intervals run first,
    ''' and these assignments then overwrite them.
    ''' </summary>
    Public Sub New(ByVal tableId As Fundamentals.Enums.TableId, ByVal state As Fundamentals.Enums.Workflow.WorkflowInstanceState, ByVal workflowId As Integer, ByVal startedInterval As Fundamentals.Model.SearchFilter.DateConstants, ByVal startedFrom As Date, ByVal startedTo As Date, ByVal completedInterval As Fundamentals.Model.SearchFilter.DateConstants, ByVal completedFrom As Date, ByVal completedTo As Date)
        Me.TableId = tableId
        WorkflowInstanceState = state
        Me.WorkflowId = workflowId

        Me.StartedInterval = startedInterval
        Me.StartedFrom = startedFrom
        Me.StartedTo = startedTo

        Me.CompletedInterval = completedInterval
        Me.CompletedFrom = completedFrom
        Me.CompletedTo = completedTo
    End Sub

    ''' <summary>
    ''' Leaves both intervals at DateConstants._Default from their initializers. It sets WorkflowId
    ''' to -1 and sets all four dates to DateTime.MinValue.
    ''' </summary>
    Public Sub New()
        TableId = Fundamentals.Enums.TableId._Default
        WorkflowInstanceState = Fundamentals.Enums.Workflow.WorkflowInstanceState._Default
        WorkflowId = -1

        StartedFrom = DateTime.MinValue
        CompletedFrom = DateTime.MinValue

        StartedTo = DateTime.MinValue
        CompletedTo = DateTime.MinValue
    End Sub

#End Region

#Region "Public Properties"

    <Runtime.Serialization.DataMember()> Public Property TableId As Fundamentals.Enums.TableId
    <Runtime.Serialization.DataMember()> Public Property WorkflowInstanceState As Fundamentals.Enums.Workflow.WorkflowInstanceState
    <Runtime.Serialization.DataMember()> Public Property WorkflowId As Integer

    ''' <summary>
    ''' This initializer runs before the body of either constructor, so it supplies the interval
    ''' only when a constructor does not set one.
    ''' </summary>
    <Runtime.Serialization.DataMember()> Public Property StartedInterval As Fundamentals.Model.SearchFilter.DateConstants = DateConstants._Default
    <Runtime.Serialization.DataMember()> Public Property StartedFrom As Date
    <Runtime.Serialization.DataMember()> Public Property StartedTo As Date

    <Runtime.Serialization.DataMember()> Public Property CompletedInterval As Fundamentals.Model.SearchFilter.DateConstants = DateConstants._Default
    <Runtime.Serialization.DataMember()> Public Property CompletedFrom As Date
    <Runtime.Serialization.DataMember()> Public Property CompletedTo As Date

    ''' <summary>
    ''' The settings are built on the first read and cached in the shared field, so every caller
    ''' gets the same instance. NewLineHandling.None writes line breaks in text unchanged.
    ''' CheckCharacters False stops the writer from raising an error on characters outside the XML
    ''' character range.
    ''' </summary>
    Private Shared ReadOnly Property SerializationXmlWriterSettings As XmlWriterSettings
        Get
            If _SerializationXmlWriterSettings Is Nothing Then
                Dim settings As New XmlWriterSettings
                settings.NewLineHandling = NewLineHandling.None

                settings.CheckCharacters = False
                _SerializationXmlWriterSettings = settings
            End If
            Return _SerializationXmlWriterSettings
        End Get
    End Property

    Private Shared _SerializationXmlWriterSettings As XmlWriterSettings


#End Region

End Class
