' Packages a published file's bytes and name as a data contract, with shared Serialize and
' Deserialize helpers that convert it to and from an XML string. Both helpers use
' DataContractSerializer with lazily cached writer and reader settings that disable XML character
' checking. The byte array is written as base64 text, so the file content takes about four
' characters for every three bytes.
Imports GartaNia.Fundamentals.Enums
Imports CommonClasses
Imports System.Xml
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text

<Serializable, DataContract()>
Public Class WorkflowVersionWrapper

#Region "Properties"
    ''' <summary>
    ''' Nothing is allowed here; the serializer then writes the member as nil, and Deserialize
    ''' restores Nothing.
    ''' </summary>
    Private _PublishedFile As Byte()
    <DataMember()> _
    Public Property PublishedFile() As Byte()
        Get
            Return _PublishedFile
        End Get
        Set(ByVal value As Byte())
            _PublishedFile = value
        End Set
    End Property

    Private _PublishedFileName As String
    <DataMember()> _
    Public Property PublishedFileName() As String
        Get
            Return _PublishedFileName
        End Get
        Set(ByVal value As String)
            _PublishedFileName = value
        End Set
    End Property
#End Region

#Region "Serialization members"
    Private Shared _SerializationXmlWriterSettings As XmlWriterSettings
    Private Shared ReadOnly Property SerializationXmlWriterSettings() As XmlWriterSettings
        Get
            If _SerializationXmlWriterSettings Is Nothing Then
                Dim settings As New XmlWriterSettings()
                ' Writes line breaks in values without normalizing them.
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
    Public Shared Function Serialize(ByVal workflowVersionWrapper As WorkflowVersionWrapper) As String
        Dim serialized As New StringBuilder()
        ' The writer must be disposed before ToString so that all buffered output reaches the
        ' StringBuilder.
        Using writer As XmlWriter = XmlWriter.Create(serialized, SerializationXmlWriterSettings)
            ' A new serializer is built on every call; only the settings objects are cached.
            Dim xmlSerializer As New DataContractSerializer(GetType(WorkflowVersionWrapper))
            xmlSerializer.WriteObject(writer, workflowVersionWrapper)
        End Using
        Return serialized.ToString()
    End Function

    Public Shared Function Deserialize(ByVal serializedWorkflowVersionWrapper As String) As WorkflowVersionWrapper
        Dim deserialized As WorkflowVersionWrapper
        Dim xmlSerializer As New DataContractSerializer(GetType(WorkflowVersionWrapper))
        Using reader As XmlReader = XmlReader.Create(New StringReader(serializedWorkflowVersionWrapper), SerializationXmlReaderSettings)
            Dim obj As Object = xmlSerializer.ReadObject(reader)
            ' Rejects both a different root type and a Nothing result. The thrown message carries
            ' the full input, which for a large file includes its whole base64 text.
            If Not (TypeOf obj Is WorkflowVersionWrapper) Then
                Throw New Exception("Passed serializedWorkflowVersionWrapper data is not WorkflowVersionWrapper: " & serializedWorkflowVersionWrapper)
            End If

            deserialized = DirectCast(obj, WorkflowVersionWrapper)
        End Using

        Return deserialized
    End Function

#End Region

End Class
