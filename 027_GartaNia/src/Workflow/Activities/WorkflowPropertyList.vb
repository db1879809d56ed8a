' A list of WorkflowProperty items that converts itself to and from XML text and finds an item by
' name in any letter case. Items are written with their Name and Value elements only.
Imports System.Xml.Serialization
Imports System.Text

Namespace Workflow.Activities
    <Serializable()>
    <XmlRoot("WorkflowPropertyList")>
    Public Class WorkflowPropertyList
        Inherits List(Of WorkflowProperty)

#Region "Constructors"
        Public Sub New()
        End Sub
#End Region

#Region "Object to xml string and vice versa"
        Public Function ToXMLString() As String
            Dim sb As New StringBuilder()
            ' A StringWriter reports UTF-16, so the text starts with an XML declaration naming
            ' utf-16.
            Dim sw As New System.IO.StringWriter(sb)
            Dim xs As New XmlSerializer(Me.GetType())
            xs.Serialize(sw, Me)
            sw.Close()
            Return sb.ToString()
        End Function


        Public Shared Function FromXMLString(ByVal publisherListString As String) As WorkflowPropertyList
            ' Nothing or empty text yields a new empty list rather than a deserialization error.
            If String.IsNullOrEmpty(publisherListString) Then
                Return New WorkflowPropertyList()
            End If
            Dim xs As New XmlSerializer(GetType(WorkflowPropertyList))
            Dim xsr As New System.IO.StringReader(publisherListString)

            Return CType(xs.Deserialize(xsr), WorkflowPropertyList)
        End Function
#End Region

#Region "Getting property value"
        ''' <summary>
        ''' Returns the first item whose lower-cased name matches, or Nothing when none does; a
        ''' Nothing name, or an item with a Nothing name, throws on ToLower.
        ''' </summary>
        Public Function GetWorkflowProperty(ByVal name As String) As WorkflowProperty
            Dim propertyName As String = name.ToLower

            For Each property1 In Me
                If property1.PropertyName.ToLower = propertyName Then
                    Return property1
                End If
            Next

            Return Nothing
        End Function
#End Region
    End Class
End Namespace
