' Attaches column metadata (name, id, type, original type, default, nullability and descriptions)
' to a property and turns it into a <column> XML element. The constructor sets every property,
' with FunctionalDescription defaulting to an empty string, and ToXmlElement emits one child
' element per property in a fixed order.
Imports System.Xml

Namespace Model.Archiving
  <AttributeUsage(AttributeTargets.Property)>
  Public Class ArchivableColumnPropertiesAttribute
    Inherits Attribute

#Region "ctor + properties"

    Public Sub New(name As String, columnId As String, type As String, typeOriginal As String, defaultValue As String, nullable As Boolean, description As String, Optional functionalDescription As String = "")
      Me.Name = name
      Me.ColumnId = columnId
      Me.Type = type
      Me.TypeOriginal = typeOriginal
      Me.DefaultValue = defaultValue
      Me.Nullable = nullable
      Me.Description = description
      Me.FunctionalDescription = functionalDescription
    End Sub


    Public Property Name As String
    Public Property ColumnId As String
    Public Property Type As String
    Public Property TypeOriginal As String
    Public Property DefaultValue As String
    Public Property Nullable As Boolean
    Public Property Description As String
    Public Property FunctionalDescription As String


#End Region

    Public Function ToXmlElement() As XmlElement
      ' A fresh XmlDocument owns the result on each call, so a caller placing it in another
      ' document must bring it over with ImportNode first, because AppendChild across documents
      ' throws.
      Dim regXmlDoc As New XmlDocument

      ' Create empty node with a "column" tag
      Dim regXmlColumnNode As XmlElement = regXmlDoc.CreateElement("column")

      Dim regXmlNameNode As XmlElement = regXmlDoc.CreateElement("name")
      regXmlNameNode.InnerText = Me.Name

      Dim regXmlColumnIdNode As XmlElement = regXmlDoc.CreateElement("columnID")
      regXmlColumnIdNode.InnerText = Me.ColumnId

      Dim regXmlTypeNode As XmlElement = regXmlDoc.CreateElement("type")
      regXmlTypeNode.InnerText = Me.Type

      Dim regXmlTypeOriginalNode As XmlElement = regXmlDoc.CreateElement("typeOriginal")
      regXmlTypeOriginalNode.InnerText = Me.TypeOriginal

      Dim regXmlDefaultValueNode As XmlElement = regXmlDoc.CreateElement("defaultValue")
      regXmlDefaultValueNode.InnerText = Me.DefaultValue

      Dim regXmlNullableNode As XmlElement = regXmlDoc.CreateElement("nullable")
      ' Boolean.ToString gives "True" or "False", and lowering yields "true" or "false"; e.g.
      ' Nullable False becomes <nullable>false</nullable>.
      regXmlNullableNode.InnerText = Me.Nullable.ToString.ToLower

      Dim regXmlDescriptionNode As XmlElement = regXmlDoc.CreateElement("description")
      regXmlDescriptionNode.InnerText = Me.Description

      Dim regXmlFunctionalDescriptionNode As XmlElement = regXmlDoc.CreateElement("functionalDescription")
      regXmlFunctionalDescriptionNode.InnerText = Me.FunctionalDescription


      'Add the child nodes under node "column"
      With regXmlColumnNode
        ' The order of appending fixes the child order: name, columnID, type, typeOriginal,
        ' defaultValue, nullable, description, functionalDescription.
        .AppendChild(regXmlNameNode)
        .AppendChild(regXmlColumnIdNode)
        .AppendChild(regXmlTypeNode)
        .AppendChild(regXmlTypeOriginalNode)
        .AppendChild(regXmlDefaultValueNode)
        .AppendChild(regXmlNullableNode)
        .AppendChild(regXmlDescriptionNode)
        .AppendChild(regXmlFunctionalDescriptionNode)
      End With


      ' The column element is returned without being attached to its document, which stays without
      ' a root.
      Return regXmlColumnNode
    End Function

  End Class
End Namespace
