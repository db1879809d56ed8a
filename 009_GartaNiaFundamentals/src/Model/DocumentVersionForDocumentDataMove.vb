' Holds one document version's storage paths and data strings for a data move, and writes them to
' or reads them from XML. Both ToXml forms share SetAttributesToElement and both FromXml forms
' share ParseXmlElement, so the five attribute names stay the same in every direction. One pair
' works on an element named after the class; the other works on a child element whose name the
' caller chooses.
Imports System.Xml

Namespace Model

  Public Class DocumentVersionForDocumentDataMove
    Inherits GartaNiaObject

    Public Property DocumentVersionId As Integer
    Public Property DocumentDataPath As String
    Public Property DocumentData As String
    Public Property ImageDataPath As String
    Public Property ImageData As String

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Fills all five values in one call after the Friend constructor sets up the provider.
    ''' </summary>
    Sub New(provider As Provider, documentVersionId As Integer, documentDataPath As String, documentData As String, imageDataPath As String, imageData As String)
      Me.New(provider)
      Me.DocumentVersionId = documentVersionId
      Me.DocumentDataPath = documentDataPath
      Me.DocumentData = documentData
      Me.ImageDataPath = imageDataPath
      Me.ImageData = imageData
    End Sub

    Public Overloads Sub ToXml(parentElement As XmlElement, name As String)
      ' Creates a new element with the caller's name in the parent's document and appends it as a
      ' child; nothing is returned.
      Dim newElement = parentElement.OwnerDocument.CreateElement(name)
      SetAttributesToElement(newElement)
      parentElement.AppendChild(newElement)
    End Sub

    ''' <summary>
    ''' Lets the base class create the element and then adds the same five attributes.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim elementToReturn = MyBase.ToXml(parentElement)
      SetAttributesToElement(elementToReturn)
      Return elementToReturn
    End Function

    Private Sub SetAttributesToElement(ByRef currentElement As XmlElement)
      SetAttribute(currentElement, "documentVersionId", DocumentVersionId)
      SetAttribute(currentElement, "documentDataPath", DocumentDataPath)
      SetAttribute(currentElement, "documentData", DocumentData)
      SetAttribute(currentElement, "imageDataPath", ImageDataPath)
      SetAttribute(currentElement, "imageData", ImageData)
    End Sub

    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As DocumentVersionForDocumentDataMove
      If currentElement.Name <> GetType(DocumentVersionForDocumentDataMove).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentVersionForDocumentDataMove).Name, currentElement.Name))
      End If

      Return ParseXmlElement(provider, currentElement)
    End Function

    ''' <summary>
    ''' Scans only direct children and parses the first element whose name matches, skipping nodes
    ''' that are not elements. It returns Nothing when no child matches or the parent is empty.
    ''' Unlike the other overload, it applies no class-name check.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, parentElement As XmlElement, name As String) As DocumentVersionForDocumentDataMove
      If parentElement.HasChildNodes Then
        For Each childNode As XmlNode In parentElement.ChildNodes
          If childNode.Name = name Then
            Dim childElement = TryCast(childNode, XmlElement)
            If childElement IsNot Nothing Then
              Return ParseXmlElement(provider, childElement)
            End If
          End If
        Next
      End If
      Return Nothing
    End Function

    Private Overloads Shared Function ParseXmlElement(provider As Provider, currentElement As XmlElement) As DocumentVersionForDocumentDataMove
      Dim version = New DocumentVersionForDocumentDataMove(provider) With {.DocumentVersionId = GetInteger(currentElement, "documentVersionId"),
        .DocumentDataPath = GetString(currentElement, "documentDataPath"),
        .DocumentData = GetString(currentElement, "documentData"),
        .ImageDataPath = GetString(currentElement, "imageDataPath"),
        .ImageData = GetString(currentElement, "imageData")}
      Return version
    End Function

  End Class

End Namespace
