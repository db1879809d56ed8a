' Packages a workflow instance string, an action value and a message as a data contract, with
' shared helpers that turn it into an XML string and back. Serialize and Deserialize both use
' DataContractSerializer with cached, lazily built settings that turn off XML character checking.
' As a result, text containing characters outside the XML 1.0 allowed set is written and read
' instead of rejected. The two methods form a pair: Deserialize accepts only text whose root is
' this contract.
Imports GartaNia.Fundamentals.Enums
Imports CommonClasses
Imports System.Xml
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text

<Serializable, DataContract()>
Public Class WorkflowInstanceLogWrapper

#Region "Constant"
    ''' <summary>
    ''' The WorkflowInstance setter does not apply this 255-character limit, so any check belongs to
    ''' the caller.
    ''' </summary>
    Public Const WorkflowInstanceMaxLength As Integer = 255
#End Region

#Region "Properties"
    Private _WorkflowInstance As String
    <DataMember()> _
    Public Property WorkflowInstance() As String
        Get
            Return _WorkflowInstance
        End Get
        Set(ByVal value As String)
            _WorkflowInstance = value
        End Set
    End Property

    Private _ActionId As WorkflowActionValues
    <DataMember()> _
    Public Property ActionId() As WorkflowActionValues
        Get
            Return _ActionId
        End Get
        Set(ByVal value As WorkflowActionValues)
            _ActionId = value
        End Set
    End Property

    Private _Message As String
    <DataMember()> _
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property
#End Region

#Region "Serialization members"
    Private Shared _SerializationXmlWriterSettings As XmlWriterSettings
    Private Shared ReadOnly Property SerializationXmlWriterSettings() As XmlWriterSettings
        Get
            If _SerializationXmlWriterSettings Is Nothing Then
                Dim settings As New XmlWriterSettings()
                ' None leaves line breaks in string values exactly as given instead of normalizing
                ' them.
                settings.NewLineHandling = NewLineHandling.None
                settings.CheckCharacters = False
                _SerializationXmlWriterSettings = settings
            End If

            Return _SerializationXmlWriterSettings
        End Get
    End Property

    Private Shared _SerializationXmlReaderSettings As XmlReaderSettings
    Private Shared ReadOnly Property SerializationXmlReaderSettings() As XmlReaderSettings
        Get
            If _SerializationXmlReaderSettings Is Nothing Then
                _SerializationXmlReaderSettings = New XmlReaderSettings()
                _SerializationXmlReaderSettings.CheckCharacters = False
            End If
            Return _SerializationXmlReaderSettings
        End Get
    End Property
#End Region

#Region "Serialization functions"
    Public Shared Function Serialize(ByVal workflowInstanceLogWrapper As WorkflowInstanceLogWrapper) As String
        Dim serialized As New StringBuilder()
        ' Disposing the writer at End Using flushes it into the StringBuilder, so ToString must
        ' come after the block or the text would be incomplete.
        Using writer As XmlWriter = XmlWriter.Create(serialized, SerializationXmlWriterSettings)
            Dim xmlSerializer As New DataContractSerializer(GetType(WorkflowInstanceLogWrapper))
            xmlSerializer.WriteObject(writer, workflowInstanceLogWrapper)
        End Using
        Return serialized.ToString()
    End Function

    Public Shared Function Deserialize(ByVal serializedWorkflowInstanceLogWrapper As String) As WorkflowInstanceLogWrapper
        Dim deserialized As WorkflowInstanceLogWrapper
        Dim xmlSerializer As New DataContractSerializer(GetType(WorkflowInstanceLogWrapper))
        ' A Nothing argument makes StringReader throw ArgumentNullException before any parsing.
        Using reader As XmlReader = XmlReader.Create(New StringReader(serializedWorkflowInstanceLogWrapper), SerializationXmlReaderSettings)
            Dim obj As Object = xmlSerializer.ReadObject(reader)
            ' This also catches a Nothing result, since TypeOf Nothing Is gives False, and turns
            ' it into an exception with the whole input appended to the message.
            If Not (TypeOf obj Is WorkflowInstanceLogWrapper) Then
                Throw New Exception("Passed serializedWorkflowVersionWrapper data is not WorkflowVersionWrapper: " & serializedWorkflowInstanceLogWrapper)
            End If

            deserialized = DirectCast(obj, WorkflowInstanceLogWrapper)
        End Using

        Return deserialized
    End Function

#End Region

End Class
