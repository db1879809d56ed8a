' Carries an activity outcome (result text, error text, stack trace and a success flag) and
' converts it to and from an XML string with DataContractSerializer. Serialize output is meant to
' be passed back into Deserialize.
Imports System.Runtime.Serialization
Imports System.Text

<Serializable()>
<DataContract()>
Public Class ResultDataWrapper

    <DataMember()>
    Public Property ResultString As String

    <DataMember()>
    Public Property ErrorMessage As String

    <DataMember()>
    Public Property ExceptionStackTrace As String

    <DataMember()>
    Public Property ExecutedSuccessfully As Boolean

    Public Shared Function Serialize(activityData As ResultDataWrapper) As String
        Dim stringBuilder As New StringBuilder()

        ' The writer must be disposed before ToString, because XmlWriter buffers its output and
        ' flushes it into the StringBuilder only when flushed or closed.
        Using writer = Xml.XmlWriter.Create(stringBuilder)
            Dim serializer As DataContractSerializer = New DataContractSerializer(GetType(ResultDataWrapper))

            serializer.WriteObject(writer, activityData)
        End Using

        Return stringBuilder.ToString()
    End Function

    Public Shared Function Deserialize(serializedActivityData As String) As ResultDataWrapper
        Dim result As ResultDataWrapper
        Dim serializer As DataContractSerializer = New DataContractSerializer(GetType(ResultDataWrapper))

        ' Input that is not XML, or whose root element does not match this contract, makes
        ' ReadObject throw rather than return Nothing.
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(New IO.StringReader(serializedActivityData))
            result = serializer.ReadObject(reader)
        End Using

        Return result
    End Function
End Class
