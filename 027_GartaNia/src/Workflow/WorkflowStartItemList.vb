' A list of WorkflowStartItem entries that converts to and from XML text with the standard XML
' serializer. Each item's read-only NodeType is not written and is recomputed from TableId.
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml.Serialization

Namespace Workflow
    <Serializable()>
    <XmlRoot("WorkflowStartItemList")>
    <DataContract>
    Public Class WorkflowStartItemList
        Inherits List(Of WorkflowStartItem)
#Region "Constructors"
        Public Sub New()
        End Sub
#End Region

#Region "Public Methods"
        'public methods to serialize/de-serialize this class
        Public Function ToXMLString() As String
            Dim sb As New StringBuilder()
            ' A StringWriter reports UTF-16, so the text begins with an XML declaration naming
            ' utf-16.
            Dim sw As New IO.StringWriter(sb)
            Dim xs As New XmlSerializer(Me.GetType())
            xs.Serialize(sw, Me)
            sw.Close()
            Return sb.ToString()
        End Function

        Public Shared Function FromXMLString(ByVal publisherListString As String) As WorkflowStartItemList
            ' Nothing or empty text gives an empty list instead of a serializer error.
            If String.IsNullOrEmpty(publisherListString) Then
                Return New WorkflowStartItemList()
            End If

            Dim xs As New XmlSerializer(GetType(WorkflowStartItemList))
            Dim xsr As New IO.StringReader(publisherListString)

            Return DirectCast(xs.Deserialize(xsr), WorkflowStartItemList)
        End Function
#End Region
    End Class

End Namespace
