' A Part that reads its XML through properties after checking for a null element, and whose ToXml
' sets Part's six attributes through the properties rather than the fields.
Namespace Objects
  <Obsolete("PersonPart class has been obsolete in scope of 3886 task")>
  Public Class PersonPart
    Inherits Part

    Public Sub New()
      MyBase.new()
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(currentElement)
    End Sub

    <Obsolete("FromXml method has been obsolete in scope of 3886 task")>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      ' A null element raises ArgumentNullException, naming the parameter and this object's
      ' runtime type.
      If currentElement Is Nothing Then
        Throw New ArgumentNullException("currentElement", String.Format("Class {0}", Me.GetType.ToString))
      End If
      ' MyBase.FromXml is not called here, so neither Part's nor ObjectBase's FromXml runs, and
      ' only these six attributes are read.
      TableId = GetAttributeValueInteger(currentElement, "TableId")
      RecordID = GetAttributeValueInteger(currentElement, "RecordId")
      PartTableId = GetAttributeValueInteger(currentElement, "PartTableId")
      PartRecordId = GetAttributeValueInteger(currentElement, "PartRecordId")
      PartId = GetAttributeValueInteger(currentElement, "PartId")
      DisplayName = GetAttributeValueString(currentElement, "DisplayName")
    End Sub

    <Obsolete("ToXml method has been obsolete in scope of 3886 task")>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ' MyBase.ToXml is Part.ToXml, which already writes these same six attributes, and the calls
      ' below set them again to the same values.
      ToXml = MyBase.ToXml(parentElement)
      SetAttributeValue(ToXml, "PartId", PartId)
      SetAttributeValue(ToXml, "PartTableId", PartTableId)
      SetAttributeValue(ToXml, "PartRecordId", PartRecordId)
      SetAttributeValue(ToXml, "TableId", TableId)
      SetAttributeValue(ToXml, "RecordId", RecordID)
      SetAttributeValue(ToXml, "DisplayName", DisplayName)
    End Function

  End Class
End Namespace
