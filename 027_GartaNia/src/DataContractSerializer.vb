' Turns a T into XML text and back with a data contract serializer for T. Serialize writes through
' an XmlWriter into a StringBuilder. Deserialize reads the text back through an XmlReader over a
' StringReader.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Text

<Serializable, DataContract> _
Public Class DataContractSerializer(Of T)

    Public Shared Function Serialize(ByVal t As T) As String
        Dim serializedText As New StringBuilder()
        Dim writer As XmlWriter = XmlWriter.Create(serializedText)
        Dim Serializer As New DataContractSerializer(GetType(T))
        Serializer.WriteObject(writer, t)
        ' The XmlWriter buffers its output, so it must be flushed before the StringBuilder holds
        ' the complete XML.
        writer.Flush()
        Return serializedText.ToString()
    End Function

    Public Shared Function Deserialize(ByVal serializedString As String) As T
        Dim Serializer As New DataContractSerializer(GetType(T))
        Return CType(Serializer.ReadObject(XmlReader.Create(New StringReader(serializedString))), T)
    End Function

End Class
