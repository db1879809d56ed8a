' Gives each object an XML round trip and a shallow copy. ToXmlDocument and ToXmlString wrap
' ToXml's output in an "object" root. FromXmlDocument and FromXmlString select the first element
' under that root and call FromXml. FromXml rejects Nothing and any element not named after the
' runtime class. Subclasses override ToXml and FromXml, calling the base first and then using the
' attribute helpers. Clone copies the fields member by member.
Imports System.Xml

Namespace Objects
  Public MustInherit Class ObjectBase
    Implements ICloneable

    Public Overridable Function ToXmlDocument() As XmlDocument
      Dim xmlDoc As XmlDocument = New XmlDocument()
      Dim xmlElement As XmlElement = xmlDoc.CreateElement("object")
      xmlDoc.AppendChild(xmlElement)
      ToXml(xmlElement)
      Return xmlDoc
    End Function

    Public Overridable Sub FromXmlDocument(ByVal xmlDocument As XmlDocument)
      ' If the root has no element child, the value passed on is Nothing, and FromXml rejects it
      ' with ArgumentNullException.
      Dim currentElement As XmlElement = TryCast(xmlDocument.SelectSingleNode("/object/*"), XmlElement)
      FromXml(currentElement)
    End Sub

    Public Function ToXmlString() As String
      Return ToXmlDocument().OuterXml
    End Function

    Public Sub FromXmlString(ByVal xml As String)
      Dim xmlDoc As XmlDocument = New XmlDocument()
      xmlDoc.LoadXml(xml)
      FromXmlDocument(xmlDoc)
    End Sub


    Public Overridable Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(Me.GetType.Name)
      parentElement.AppendChild(currentElement)
      Return currentElement
    End Function

    Public Overridable Sub FromXml(ByVal currentElement As XmlElement)
      ' The exception message carries the full runtime type name, so a failed load names the class
      ' that rejected it.
      If currentElement Is Nothing Then
        Throw New ArgumentNullException("currentElement", String.Format("Class {0}", Me.GetType.ToString))
      End If

      ' Only an element whose name exactly matches this object's class name passes. For example, a
      ' Note object refuses a NoteList element.
      If currentElement.Name = Me.GetType.Name Then
        'do nothing
      Else
        Throw New Exception(String.Format("The object {0} was called with a xml element that was not valid", New String() {
                                          Me.GetType.Name}))
      End If
    End Sub

#Region "Protected methodes"

    Protected Function GetAttributeValue(currentElement As XmlElement, attributeName As String) As String
      Dim currentAttribute As XmlAttribute = TryCast(currentElement.Attributes.GetNamedItem(attributeName), XmlAttribute)
      If currentAttribute IsNot Nothing Then
        GetAttributeValue = currentAttribute.Value
      Else
        GetAttributeValue = ""
      End If
    End Function

    Protected Function GetAttributeValueString(currentElement As XmlElement, attributeName As String) As String
      Return GetAttributeValue(currentElement, attributeName)
    End Function

    Protected Function GetAttributeValueInteger(currentElement As XmlElement, attributeName As String) As Integer
      Return CInt(GetAttributeValue(currentElement, attributeName))
    End Function

    ''' <summary>
    ''' An absent or empty attribute returns defaultValue. Text that is present but not numeric
    ''' still throws from CInt.
    ''' </summary>
    Protected Function GetAttributeValueInteger(currentElement As XmlElement, attributeName As String, defaultValue As Integer) As Integer
      Dim returnValue = GetAttributeValue(currentElement, attributeName)

      If returnValue = "" Then
        Return defaultValue
      Else
        Return CInt(returnValue)
      End If
    End Function

    Protected Function GetAttributeValueDouble(currentElement As XmlElement, attributeName As String) As Double
      Return CDbl(GetAttributeValue(currentElement, attributeName))
    End Function

    Protected Function GetAttributeValueDate(currentElement As XmlElement, attributeName As String) As Date
      ' With no styles given, Z-suffixed text comes back converted to local time with Kind Local.
      ' Note compensates by calling ToUniversalTime.
      Return DateTime.Parse(GetAttributeValue(currentElement, attributeName))
    End Function

    Protected Function GetAttributeValueBoolean(currentElement As XmlElement, attributeName As String) As Boolean
      Return Xml.XmlConvert.ToBoolean(GetAttributeValue(currentElement, attributeName))
    End Function

    Protected Sub SetAttributeValue(currentElement As XmlElement, attributeName As String, attributeValue As String)
      ' Append replaces any attribute of the same name already on the element.
      Dim currentAttribute As XmlAttribute = currentElement.Attributes.Append(currentElement.OwnerDocument.CreateAttribute(attributeName))
      currentAttribute.Value = attributeValue
    End Sub

    Protected Sub SetAttributeValue(currentElement As XmlElement, attributeName As String, attributeValue As Integer)
      SetAttributeValue(currentElement, attributeName, attributeValue.ToString)
    End Sub
    Protected Sub SetAttributeValue(currentElement As XmlElement, attributeName As String, attributeValue As Double)
      SetAttributeValue(currentElement, attributeName, attributeValue.ToString)
    End Sub

    Protected Sub SetAttributeValue(currentElement As XmlElement, attributeName As String, attributeValue As Date)
      ' "u" writes to the whole second with a trailing Z and does not convert the value first.
      SetAttributeValue(currentElement, attributeName, attributeValue.ToString("u"))
    End Sub

    Protected Sub SetAttributeValue(currentElement As XmlElement, attributeName As String, attributeValue As Boolean)
      ' True converts to -1 in Visual Basic, and Abs makes it 1. GetAttributeValueBoolean reads
      ' "1" and "0" back.
      SetAttributeValue(currentElement, attributeName, Math.Abs(CInt(attributeValue)).ToString)
    End Sub
#End Region

    ''' <summary>
    ''' MemberwiseClone copies only field values, so reference-type fields in the copy point to the
    ''' same objects. Because the method is Protected, outside code reaches it through ICloneable.
    ''' </summary>
    Protected Function Clone() As Object Implements ICloneable.Clone
      Return MemberwiseClone()
    End Function

  End Class

End Namespace
