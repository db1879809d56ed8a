' A list of SetMetaFormField rows that converts to and from XML text. The root name
' ArrayOfSetMetaFormField is the serializer's default for a plain list or array of this type, so
' XML written from one reads back here too.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text

Namespace Workflow.ActivitiesV1.DesigneClasses
    <Serializable()>
    <XmlRoot("ArrayOfSetMetaFormField")>
    Public Class SetMetaFormFieldList
        Inherits List(Of SetMetaFormField)

#Region "Constructors"
        Public Sub New()
        End Sub
#End Region

#Region "Public methods"
        Public Function ToXMLString() As String
            Dim sb As New StringBuilder()
            Dim settings As New XmlWriterSettings()
            ' Output has no <?xml ...?> header, unlike the other lists' ToXMLString.
            settings.OmitXmlDeclaration = True
            Dim writer As XmlWriter = XmlWriter.Create(sb, settings)

            Dim xs As New XmlSerializer(Me.GetType())
            xs.Serialize(writer, Me)
            ' Closing flushes the writer; reading sb before this could miss the buffered end of
            ' the XML.
            writer.Close()
            Return sb.ToString()
        End Function


        Public Shared Function FromXMLString(ByVal publisherListString As String) As SetMetaFormFieldList
            If String.IsNullOrEmpty(publisherListString) Then
                Return New SetMetaFormFieldList
            End If
            Dim xs As New XmlSerializer(GetType(SetMetaFormFieldList))
            Dim xsr As New System.IO.StringReader(publisherListString)

            Return CType(xs.Deserialize(xsr), SetMetaFormFieldList)
        End Function
#End Region
    End Class

End Namespace
