' Configures the document store, which carries no settings of its own. The constructor only sets
' Type, and PackXml stores in Xml an object root holding one attribute-less element named after
' the runtime type.
Imports System.Xml

Namespace Model.Configuration

  Public Class DocumentStoreConfiguration
    Inherits Configuration

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.DocumentStore
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "Document store"
      End Get
    End Property

    Public Overrides Sub PackXml()

      ' create xml of configuration
      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Xml = document.OuterXml

    End Sub

    ''' <summary>
    ''' Parses Xml and locates the element the same way as the other configurations; an empty or
    ''' malformed string makes LoadXml throw XmlException.
    ''' </summary>
    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument
      document.LoadXml(Xml)
      Dim element As XmlElement
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

    End Sub

  End Class

End Namespace
