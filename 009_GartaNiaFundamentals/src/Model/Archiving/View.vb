' Describes an archived view by its name, original query text and description, in two XML forms.
' The XmlElement attributes name the elements for XmlSerializer, and ToXmlElement writes the same
' three elements by hand under a "view" element.
Imports System.Xml
Imports System.Xml.Serialization

Namespace Model.Archiving

    Public Class View

        Inherits GartaNiaObject

#Region "Constructor"
        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create instances while
        ''' deserializing.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(name As String, originalQuery As String, description As String)
            Me.Name = name
            Me.OriginalQuery = originalQuery
            Me.Description = description
        End Sub
#End Region

#Region "Properties"
        <XmlElement("name")>
        Public Property Name As String

        <XmlElement("queryOriginal")>
        Public Property OriginalQuery As String

        <XmlElement("description")>
        Public Property Description As String
#End Region

        ''' <summary>
        ''' Has no XmlElement attribute, so XmlSerializer writes it under its property name, but
        ''' ToXmlElement leaves it out.
        ''' </summary>
        Public Property Deleted As Boolean

#Region "Methods"
        ''' <summary>
        ''' The element is created by the given document but not attached to it; the caller must
        ''' append the returned "view" element. The children always come in the order name,
        ''' queryOriginal, description.
        ''' </summary>
        Public Function ToXmlElement(xmlDocument As XmlDocument) As XmlElement
            Dim xmlElement As XmlElement = xmlDocument.CreateElement("view")

            Dim name As XmlElement = xmlDocument.CreateElement("name")
            name.InnerText = Me.Name

            Dim original As XmlElement = xmlDocument.CreateElement("queryOriginal")
            original.InnerText = Me.OriginalQuery

            Dim description As XmlElement = xmlDocument.CreateElement("description")
            description.InnerText = Me.Description

            xmlElement.AppendChild(name)
            xmlElement.AppendChild(original)
            xmlElement.AppendChild(description)

            Return xmlElement
        End Function
#End Region
    End Class
End Namespace
