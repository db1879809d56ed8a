' A list of WorkflowEmailDocument entries with two text formats. ToXMLString and FromXMLString use
' the standard XML serializer, while ToCustomXMLString and FromCustomXMLString write and read a
' hand-built format with lower-case attributes and enums as integers. Text from one pair cannot be
' read by the other. Clone copies every entry.
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    <Serializable()>
    Public Class WorkflowEmailDocumentList
        Inherits List(Of WorkflowEmailDocument)
        Implements ICloneable

#Region "Constructors"
        Public Sub New()
        End Sub
#End Region

#Region "Public Methods"
        Public Function ToXMLString() As String
            Dim sb As New StringBuilder()
            Dim sw As New IO.StringWriter(sb)
            Dim xs As New XmlSerializer(Me.GetType())
            xs.Serialize(sw, Me)
            sw.Close()
            Return sb.ToString()
        End Function

        Public Shared Function FromXMLString(workflowEmailDocumentListString As String) As WorkflowEmailDocumentList
            ' Nothing or empty text yields an empty list; FromCustomXMLString has no such check
            ' and throws on empty text.
            If String.IsNullOrEmpty(workflowEmailDocumentListString) Then
                Return New WorkflowEmailDocumentList()
            End If

            Dim xs As New XmlSerializer(GetType(WorkflowEmailDocumentList))
            Dim xsr As New IO.StringReader(workflowEmailDocumentListString)

            Return DirectCast(xs.Deserialize(xsr), WorkflowEmailDocumentList)
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim workflowEmailDocumentList As New WorkflowEmailDocumentList
            For Each workflowEmailDocument As WorkflowEmailDocument In Me
                ' Each entry is cloned, so changing an entry in the copy leaves the original
                ' list's entries untouched.
                workflowEmailDocumentList.Add(CType(workflowEmailDocument.Clone, WorkflowEmailDocument))
            Next

            Return workflowEmailDocumentList
        End Function

        Public Function ToCustomXMLString() As String
            Dim xmlDoc As New XmlDocument
            Dim xmlElement As XmlElement = xmlDoc.CreateElement("WorkflowEmailDocumentList")
            xmlDoc.AppendChild(xmlElement)

            For Each workflowEmailDocument As WorkflowEmailDocument In Me
                Dim documentXMLElement As XmlElement = xmlDoc.CreateElement("WorkflowEmailDocument")

                documentXMLElement.SetAttribute("id", workflowEmailDocument.Id.ToString)
                documentXMLElement.SetAttribute("title", workflowEmailDocument.Title)
                documentXMLElement.SetAttribute("location", workflowEmailDocument.Location)
                ' Enums are stored as integers, so renumbering either enum changes what stored
                ' text means.
                documentXMLElement.SetAttribute("sendType", CInt(workflowEmailDocument.SendType).ToString)
                documentXMLElement.SetAttribute("image", CInt(workflowEmailDocument.Image).ToString)

                xmlElement.AppendChild(documentXMLElement)
            Next

            Return xmlDoc.OuterXml
        End Function

        Public Shared Function FromCustomXMLString(xmlString As String) As WorkflowEmailDocumentList
            Dim xmlDoc As New XmlDocument
            ' With no resolver, external entities or DTDs named in the text are not fetched.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(xmlString)

            Dim list As New WorkflowEmailDocumentList

            ' Reads the children of the document's first node, which is the root that
            ' ToCustomXMLString writes, since that method emits no declaration. Text that begins
            ' with an XML declaration gives an empty list, because FirstChild is then the
            ' declaration.
            For Each xmlNode As XmlNode In xmlDoc.FirstChild.ChildNodes
                Dim w As New WorkflowEmailDocument()
                ' A missing attribute makes Attributes(...) return Nothing and .Value throw; a
                ' non-numeric id, sendType or image makes CInt throw, so one bad entry fails the
                ' whole load.
                w.Id = CInt(xmlNode.Attributes("id").Value)
                w.Title = xmlNode.Attributes("title").Value
                w.Location = xmlNode.Attributes("location").Value
                w.SendType = CType(CInt(xmlNode.Attributes("sendType").Value), Workflow.ActivitiesV1.DocumentVersionSendType)
                w.Image = CType(CInt(xmlNode.Attributes("image").Value), Fundamentals.Enums.Images)

                list.Add(w)
            Next
            Return list
        End Function
#End Region


    End Class
End Namespace
