' Holds a list of changed workflow properties together with an OperationResult, and round-trips
' both through an XML string using the same DataContractSerializer pattern as ResultDataWrapper.
Imports System.Runtime.Serialization
Imports GartaNia.OperationResult
Imports System.Text
Imports GartaNia.Workflow.Activities

<System.Serializable(), DataContract()>
Public Class SetMetaFormFieldsActivityResultData
    ''' <summary>
    ''' Both members are declared As New, so a constructed object serializes an empty list and a
    ''' default result instead of Nothing.
    ''' </summary>
    <DataMember()>
    Public Property ChangedWorkflowPropertyList As New WorkflowPropertyList

    <DataMember()>
    Public Property OperationResult As New OperationResult

    Public Shared Function Serialize(data As SetMetaFormFieldsActivityResultData) As String
        Dim stringBuilder As New StringBuilder()

        ' Disposing the writer flushes it into the StringBuilder, so reading the builder inside
        ' this block could return truncated XML.
        Using writer = Xml.XmlWriter.Create(stringBuilder)
            Dim serializer As DataContractSerializer = New DataContractSerializer(GetType(SetMetaFormFieldsActivityResultData))

            serializer.WriteObject(writer, data)
        End Using

        Return stringBuilder.ToString()
    End Function

    Public Shared Function Deserialize(serializedActivityData As String) As SetMetaFormFieldsActivityResultData
        Dim result As SetMetaFormFieldsActivityResultData
        Dim serializer As DataContractSerializer = New DataContractSerializer(GetType(SetMetaFormFieldsActivityResultData))

        ' ReadObject checks the root element against this contract and throws on a mismatch or
        ' malformed input.
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(New IO.StringReader(serializedActivityData))
            result = serializer.ReadObject(reader)
        End Using

        Return result
    End Function
End Class
