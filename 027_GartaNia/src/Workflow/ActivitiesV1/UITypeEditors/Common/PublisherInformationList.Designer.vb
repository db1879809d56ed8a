Imports System.Text
Imports System.Xml.Serialization
Imports System.IO

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    <Serializable()>
    Public Class PublisherInformationList
        Inherits List(Of PublisherInformation)
        Implements ICloneable
#Region "Constructors"
        Public Sub New()
        End Sub

        Public Sub New(collection As IEnumerable(Of PublisherInformation))
            MyBase.New(collection)
        End Sub
#End Region

#Region "Public Methods"
        Public Function ToXMLString() As String
            Dim sb As New StringBuilder()
            Dim sw As New System.IO.StringWriter(sb)
            Dim xs As New XmlSerializer(Me.GetType())
            xs.Serialize(sw, Me)
            sw.Close()
            Return sb.ToString()
        End Function

        Public Shared Function FromXMLString(publisherListString As String) As PublisherInformationList
            If String.IsNullOrEmpty(publisherListString) Then
                Return New PublisherInformationList()
            End If

            Dim xs As New XmlSerializer(GetType(PublisherInformationList))
            Dim xsr As New StringReader(publisherListString)

            Return DirectCast(xs.Deserialize(xsr), PublisherInformationList)
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim list As New PublisherInformationList()

            For Each publisherInfo As PublisherInformation In Me
                list.Add(CType(publisherInfo.Clone, PublisherInformation))
            Next

            Return list
        End Function
#End Region
    End Class
End Namespace
