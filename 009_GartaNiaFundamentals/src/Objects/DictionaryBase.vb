' Adds XML round-tripping to a dictionary. ToXmlDocument and ToXmlString wrap the output in an
' "object" root. ToXml appends one element named after the runtime class. FromXmlDocument and
' FromXmlString take the first element under that root and pass it to FromXml, which checks the
' element name. The base element has no attributes and no entries, so subclasses override ToXml
' and FromXml to add their data, calling the base first. The typed attribute helpers convert to
' and from text.
Imports System.Xml

Namespace Objects
  Public MustInherit Class DictionaryBase(Of TKey, TValue)
    Inherits Dictionary(Of TKey, TValue)

    Public Function ToXmlDocument() As XmlDocument
      Dim xmlDoc As XmlDocument = New XmlDocument()
      Dim xmlElement As XmlElement = xmlDoc.CreateElement("object")
      xmlDoc.AppendChild(xmlElement)
      ToXml(xmlElement)
      Return xmlDoc
    End Function

    Public Sub FromXmlDocument(ByVal xmlDocument As XmlDocument)
      ' The path picks the first element child of the root "object" element. If there is none,
      ' TryCast yields Nothing, and that Nothing is passed on to FromXml.
      Dim xmlElement As XmlElement = TryCast(xmlDocument.SelectSingleNode("/object/*"), XmlElement)
      FromXml(xmlElement)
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
      ' The element takes the runtime class name. A subclass called Foo writes Foo, so only Foo's
      ' FromXml accepts it back.
      Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(Me.GetType.Name)
      parentElement.AppendChild(currentElement)
      Return currentElement
    End Function

    Public Overridable Sub FromXml(ByVal currentElement As XmlElement)
      ' The comparison is an ordinal, case-sensitive string match. An element written by another
      ' class, or spelled in another case, throws.
      If currentElement.Name = Me.GetType.Name Then
        'do nothing
      Else
        Throw New Exception(String.Format("The object {0} was called with a xml element that was not valid", New String() {
                                          Me.GetType.Name}))
      End If
    End Sub

#Region "Protected methodes"

    Protected Function GetAttributeValue(currentElement As XmlElement, attributeName As String) As String
      ' A missing attribute gives "" rather than Nothing. The typed readers below then have to
      ' convert that empty text.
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
      ' CInt on "" throws, so this reader needs the attribute to be present and numeric.
      Return CInt(GetAttributeValue(currentElement, attributeName))
    End Function

    Protected Function GetAttributeValueDouble(currentElement As XmlElement, attributeName As String) As Double
      ' Double.ToString on the writing side and CDbl here both follow the current culture. A value
      ' such as 1.5 reads back correctly only when both sides use the same decimal separator.
      Return CDbl(GetAttributeValue(currentElement, attributeName))
    End Function

    Protected Function GetAttributeValueDate(currentElement As XmlElement, attributeName As String) As Date
      ' RoundtripKind keeps the Z written by the "u" pattern as Kind Utc, instead of converting
      ' the value to local time.
      Return DateTime.Parse(GetAttributeValue(currentElement, attributeName), Nothing, System.Globalization.DateTimeStyles.RoundtripKind)
    End Function

    Protected Function GetAttributeValueBoolean(currentElement As XmlElement, attributeName As String) As Boolean
      ' XmlConvert.ToBoolean accepts "true", "false", "1" and "0". The Boolean writer below emits
      ' "1" or "0".
      Return Xml.XmlConvert.ToBoolean(GetAttributeValue(currentElement, attributeName))
    End Function

    Protected Sub SetAttributeValue(currentElement As XmlElement, attributeName As String, attributeValue As String)
      ' XmlAttributeCollection.Append replaces an existing attribute of the same name, so writing
      ' a name twice keeps only the last value.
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
      ' The "u" pattern keeps whole seconds and appends Z. It formats the value as given and does
      ' not convert it.
      SetAttributeValue(currentElement, attributeName, attributeValue.ToString("u"))
    End Sub

    Protected Sub SetAttributeValue(currentElement As XmlElement, attributeName As String, attributeValue As Boolean)
      ' CInt(True) is -1 in Visual Basic, so Abs turns it into 1, and False gives 0.
      SetAttributeValue(currentElement, attributeName, Math.Abs(CInt(attributeValue)).ToString)
    End Sub

#End Region

  End Class
End Namespace
