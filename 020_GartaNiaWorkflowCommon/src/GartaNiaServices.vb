''' <summary>
''' Three data-contract classes carry workflow instance, instance-log and tracking-item data as XML
''' strings. Each class pairs a static Serialize with a static Deserialize. Serialize writes the
''' object with NetDataContractSerializer into a StringBuilder, using XmlWriter settings that the
''' class creates once and reuses. Deserialize reads the string back with a DataContractSerializer
''' bound to the expected root type and throws if the result is anything else.
''' WorkflowInstanceWrapper also handles a whole List(Of WorkflowInstanceWrapper) the same way.
''' Every property is a plain backing-field wrapper marked DataMember, so each one appears as an
''' element in the XML.
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class WorkflowInstanceLogWrapper
    ''' <summary>
    ''' Length limit exposed for callers; nothing in this class compares WorkflowInstance against
    ''' it, so the setter stores text of any length.
    ''' </summary>
    Public Const WorkflowInstanceMaxLength As Integer = 255
    ''' <summary>
    ''' Built on the first read of SerializationXmlWriterSettings and then reused by every later
    ''' Serialize call on this class.
    ''' </summary>
    Private Shared _SerializationXmlWriterSettings As System.Xml.XmlWriterSettings

    Private _WorkflowInstance As String
    ''' <summary>
    ''' Data contracts write enum values by member name, so renaming a member of
    ''' WorkflowActionValues changes the XML this class produces and expects.
    ''' </summary>
    Private _ActionId As Fundamentals.Enums.WorkflowActionValues
    Private _Message As String

    <System.Runtime.Serialization.DataMember()>
    Public Property WorkflowInstance As String
        Get
            Return _WorkflowInstance
        End Get
        Set(ByVal value As String)
            _WorkflowInstance = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property ActionId As Fundamentals.Enums.WorkflowActionValues
        Get
            Return _ActionId
        End Get
        Set(ByVal value As Fundamentals.Enums.WorkflowActionValues)
            _ActionId = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Message As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property

    ''' <summary>
    ''' NewLineHandling.None writes line breaks inside Message and the other strings as they are,
    ''' without normalizing or entitizing them. CheckCharacters False stops the writer from throwing
    ''' on characters outside the XML character range.
    ''' </summary>
    Private Shared ReadOnly Property SerializationXmlWriterSettings As System.Xml.XmlWriterSettings
        Get
            If _SerializationXmlWriterSettings Is Nothing Then
                Dim settings As New System.Xml.XmlWriterSettings
                settings.NewLineHandling = System.Xml.NewLineHandling.None
                settings.CheckCharacters = False
                _SerializationXmlWriterSettings = settings
            End If
            Return _SerializationXmlWriterSettings
        End Get
    End Property

    Public Shared Function Serialize(workflowInstanceLogWrapper As WorkflowInstanceLogWrapper) As String
        Dim stringBuilder As New System.Text.StringBuilder
        ' The writer appends straight into stringBuilder, so the returned text is exactly what the
        ' serializer wrote, XML declaration included.
        Dim serializationXmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stringBuilder, SerializationXmlWriterSettings)
        ' NetDataContractSerializer stamps the root with CLR type and assembly names. Simple
        ' assembly style records the assembly by simple name only, without version, culture or
        ' public key.
        Dim dataContractSerializer As New System.Runtime.Serialization.NetDataContractSerializer
        dataContractSerializer.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        dataContractSerializer.WriteObject(serializationXmlWriter, workflowInstanceLogWrapper)
        ' XmlWriter buffers its output; without this Flush the builder can hold only part of the
        ' document when ToString runs.
        serializationXmlWriter.Flush()

        Return stringBuilder.ToString()
    End Function

    Public Shared Function Deserialize(serializedWorkflowInstanceLogWrapper As String) As WorkflowInstanceLogWrapper
        Dim value As Object
        ' The arguments give no extra known types and no cap on the object count, and they keep
        ' extension data. Object references are preserved, so the z:Id and z:Ref markers that
        ' NetDataContractSerializer emits are understood. No surrogate is used.
        Dim dataContractSerializer As New System.Runtime.Serialization.DataContractSerializer(GetType(WorkflowInstanceLogWrapper), New Type() {}, Integer.MaxValue, False, True, Nothing)
        Dim xmlReader As New System.Xml.XmlTextReader(New System.IO.StringReader(serializedWorkflowInstanceLogWrapper))
        ' With no resolver, nothing external is fetched while parsing. DtdProcessing.Prohibit
        ' makes any DOCTYPE in the input raise an XmlException before ReadObject returns.
        xmlReader.XmlResolver = Nothing
        xmlReader.DtdProcessing = System.Xml.DtdProcessing.Prohibit
        value = dataContractSerializer.ReadObject(xmlReader)
        ' A nil root makes ReadObject return Nothing, which fails this TypeOf test. The exception
        ' text embeds the whole input string, so large payloads produce large messages.
        If Not (TypeOf value Is WorkflowInstanceLogWrapper) Then
            Throw New System.Exception("Passed serializedWorkflowVersionWrapper data is not WorkflowVersionWrapper: " + serializedWorkflowInstanceLogWrapper)
        End If

        Return DirectCast(value, WorkflowInstanceLogWrapper)
    End Function
End Class

<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class WorkflowInstanceWrapper
    ''' <summary>
    ''' Same limit as in WorkflowInstanceLogWrapper; WorkflowInstanceId is not checked against it
    ''' here either.
    ''' </summary>
    Public Const WorkflowInstanceMaxLength As Integer = 255
    ''' <summary>
    ''' This class keeps its own lazily built settings object, with the same two options as the
    ''' other classes.
    ''' </summary>
    Private Shared _SerializationXmlWriterSettings As System.Xml.XmlWriterSettings

    Private _WorkflowInstanceId As String
    Private _WorkflowFileName As String
    Private _TableId As Integer
    Private _RecordId As Integer
    Private _UserId As Integer
    Private _UserName As String
    Private _WorkflowVersionId As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Property WorkflowInstanceId As String
        Get
            Return _WorkflowInstanceId
        End Get
        Set(ByVal value As String)
            _WorkflowInstanceId = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property WorkflowFileName As String
        Get
            Return _WorkflowFileName
        End Get
        Set(ByVal value As String)
            _WorkflowFileName = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property TableId As Integer
        Get
            Return _TableId
        End Get
        Set(ByVal value As Integer)
            _TableId = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property RecordId As Integer
        Get
            Return _RecordId
        End Get
        Set(ByVal value As Integer)
            _RecordId = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property UserId As Integer
        Get
            Return _UserId
        End Get
        Set(ByVal value As Integer)
            _UserId = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property UserName As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property WorkflowVersionId As Integer
        Get
            Return _WorkflowVersionId
        End Get
        Set(ByVal value As Integer)
            _WorkflowVersionId = value
        End Set
    End Property

    Private Shared ReadOnly Property SerializationXmlWriterSettings As System.Xml.XmlWriterSettings
        Get
            If _SerializationXmlWriterSettings Is Nothing Then
                Dim settings As New System.Xml.XmlWriterSettings
                settings.NewLineHandling = System.Xml.NewLineHandling.None
                settings.CheckCharacters = False
                _SerializationXmlWriterSettings = settings
            End If
            Return _SerializationXmlWriterSettings
        End Get
    End Property

    ''' <summary>
    ''' Same write path as WorkflowInstanceLogWrapper.Serialize: the NetDataContractSerializer
    ''' output uses simple assembly names and is flushed into the builder before ToString.
    ''' </summary>
    Public Shared Function Serialize(workflowInstanceLogWrapper As WorkflowInstanceWrapper) As String
        Dim stringBuilder As New System.Text.StringBuilder
        Dim serializationXmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stringBuilder, SerializationXmlWriterSettings)
        Dim dataContractSerializer As New System.Runtime.Serialization.NetDataContractSerializer
        dataContractSerializer.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        dataContractSerializer.WriteObject(serializationXmlWriter, workflowInstanceLogWrapper)
        serializationXmlWriter.Flush()

        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' The list itself becomes the XML root, so this output must be read with DeserializeList, not
    ''' Deserialize. An empty list yields a root element with no children.
    ''' </summary>
    Public Shared Function SerializeList(list As List(Of WorkflowInstanceWrapper)) As String
        Dim stringBuilder As New System.Text.StringBuilder
        Dim serializationXmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stringBuilder, SerializationXmlWriterSettings)
        Dim dataContractSerializer As New System.Runtime.Serialization.NetDataContractSerializer
        dataContractSerializer.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        dataContractSerializer.WriteObject(serializationXmlWriter, list)
        serializationXmlWriter.Flush()

        Return stringBuilder.ToString()
    End Function

    Public Shared Function Deserialize(serializedWorkflowInstanceWrapper As String) As WorkflowInstanceWrapper
        Dim value As Object
        ' Bound to WorkflowInstanceWrapper. A root of another contract, such as the list form from
        ' SerializeList, makes ReadObject throw a SerializationException before the type check
        ' below.
        Dim dataContractSerializer As New System.Runtime.Serialization.DataContractSerializer(GetType(WorkflowInstanceWrapper), New Type() {}, Integer.MaxValue, False, True, Nothing)
        Dim xmlReader As New System.Xml.XmlTextReader(New System.IO.StringReader(serializedWorkflowInstanceWrapper))
        xmlReader.XmlResolver = Nothing
        xmlReader.DtdProcessing = System.Xml.DtdProcessing.Prohibit
        value = dataContractSerializer.ReadObject(xmlReader)
        If Not (TypeOf value Is WorkflowInstanceWrapper) Then
            Throw New System.Exception("Passed serializedWorkflowVersionWrapper data is not WorkflowVersionWrapper: " + serializedWorkflowInstanceWrapper)
        End If

        Return DirectCast(value, WorkflowInstanceWrapper)
    End Function

    Public Shared Function DeserializeList(serializedWorkflowInstanceWrapper As String) As List(Of WorkflowInstanceWrapper)
        Dim value As Object
        ' Expects the collection root that SerializeList writes; the reader restrictions are the
        ' same as in Deserialize.
        Dim dataContractSerializer As New System.Runtime.Serialization.DataContractSerializer(GetType(List(Of WorkflowInstanceWrapper)), New Type() {}, Integer.MaxValue, False, True, Nothing)
        Dim xmlReader As New System.Xml.XmlTextReader(New System.IO.StringReader(serializedWorkflowInstanceWrapper))
        xmlReader.XmlResolver = Nothing
        xmlReader.DtdProcessing = System.Xml.DtdProcessing.Prohibit
        value = dataContractSerializer.ReadObject(xmlReader)
        ' A nil root, for which ReadObject returns Nothing, fails here, while an empty list passes
        ' and is returned as an empty List.
        If Not (TypeOf value Is List(Of WorkflowInstanceWrapper)) Then
            Throw New System.Exception("Passed serializedWorkflowVersionWrapper data is not WorkflowVersionWrapper: " + serializedWorkflowInstanceWrapper)
        End If

        Return DirectCast(value, List(Of WorkflowInstanceWrapper))
    End Function
End Class

<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class WorkflowTrackingItemWrapper
    ''' <summary>
    ''' A shared settings object, created on first use by SerializationXmlWriterSettings, like the
    ''' ones in the two classes above.
    ''' </summary>
    Private Shared _SerializationXmlWriterSettings As System.Xml.XmlWriterSettings

    Private _Name As String
    Private _StatusString As String
    ''' <summary>
    ''' Data contracts write a DateTime with a marker for its Kind: Z for Utc, an offset for Local
    ''' and none for Unspecified. Local and UTC values therefore stay distinguishable in the XML.
    ''' </summary>
    Private _Occurred As DateTime
    Private _WorkflowInstance As String
    Private _Details As String

    Private Shared ReadOnly Property SerializationXmlWriterSettings As System.Xml.XmlWriterSettings
        Get
            If _SerializationXmlWriterSettings Is Nothing Then
                Dim settings As New System.Xml.XmlWriterSettings
                settings.NewLineHandling = System.Xml.NewLineHandling.None
                settings.CheckCharacters = False
                _SerializationXmlWriterSettings = settings
            End If
            Return _SerializationXmlWriterSettings
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property StatusString As String
        Get
            Return _StatusString
        End Get
        Set(ByVal value As String)
            _StatusString = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Occurred As DateTime
        Get
            Return _Occurred
        End Get
        Set(ByVal value As DateTime)
            _Occurred = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property WorkflowInstance As String
        Get
            Return _WorkflowInstance
        End Get
        Set(ByVal value As String)
            _WorkflowInstance = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Details As String
        Get
            Return _Details
        End Get
        Set(ByVal value As String)
            _Details = value
        End Set
    End Property

    ''' <summary>
    ''' Produces a document with a single tracking item as its root, matching what Deserialize below
    ''' is bound to read.
    ''' </summary>
    Public Shared Function Serialize(workflowInstanceLogWrapper As WorkflowTrackingItemWrapper) As String
        Dim stringBuilder As New System.Text.StringBuilder
        Dim serializationXmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stringBuilder, SerializationXmlWriterSettings)
        Dim dataContractSerializer As New System.Runtime.Serialization.NetDataContractSerializer
        dataContractSerializer.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        dataContractSerializer.WriteObject(serializationXmlWriter, workflowInstanceLogWrapper)
        serializationXmlWriter.Flush()

        Return stringBuilder.ToString()
    End Function

    Public Shared Function Deserialize(serializedWorkflowTrackingItemWrapper As String) As WorkflowTrackingItemWrapper
        Dim value As Object
        Dim dataContractSerializer As New System.Runtime.Serialization.DataContractSerializer(GetType(WorkflowTrackingItemWrapper), New Type() {}, Integer.MaxValue, False, True, Nothing)
        Dim xmlReader As New System.Xml.XmlTextReader(New System.IO.StringReader(serializedWorkflowTrackingItemWrapper))
        xmlReader.XmlResolver = Nothing
        xmlReader.DtdProcessing = System.Xml.DtdProcessing.Prohibit
        value = dataContractSerializer.ReadObject(xmlReader)
        ' Rejects a nil root in the same way as the other Deserialize methods. The message embeds
        ' the full input text.
        If Not (TypeOf value Is WorkflowTrackingItemWrapper) Then
            Throw New System.Exception("Passed serializedWorkflowVersionWrapper data is not WorkflowVersionWrapper: " + serializedWorkflowTrackingItemWrapper)
        End If

        Return DirectCast(value, WorkflowTrackingItemWrapper)
    End Function
End Class
