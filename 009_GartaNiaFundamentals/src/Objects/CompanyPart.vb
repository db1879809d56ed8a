' Specialises Part as a link between a record (TableId, RecordId) and a part record (PartTableId,
' PartRecordId), with a PartId and a DisplayName. It maps these six values to and from XML
' attributes. The enum values are stored as integers.
Option Strict On
Option Explicit On
Namespace Objects
Public Class CompanyPart
    Inherits Part

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()

        FromXml(currentElement)

    End Sub

    ''' <summary>
    ''' Unlike ToXml, this does not call MyBase.FromXml. It checks for Nothing itself and then sets
    ''' the inherited properties straight from the attributes.
    ''' </summary>
    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
        ' Fails early with the concrete type name in the message, so the caller can tell which
        ' subclass got no element.
        If currentElement Is Nothing Then
            Throw New ArgumentNullException("currentElement", String.Format("Class {0}", Me.GetType().ToString()))
        End If

        ' The integer attributes are cast to Enums.TableId without a range check.
        TableId = CType(GetAttributeValueInteger(currentElement, "TableId"), Enums.TableId)
        RecordID = GetAttributeValueInteger(currentElement, "RecordId")
        PartTableId = CType(GetAttributeValueInteger(currentElement, "PartTableId"), Enums.TableId)
        PartRecordId = GetAttributeValueInteger(currentElement, "PartRecordId")
        PartId = GetAttributeValueInteger(currentElement, "PartId")
        DisplayName = GetAttributeValueString(currentElement, "DisplayName")

    End Sub

    ''' <summary>
    ''' Writes the same six attribute names that FromXml reads, onto the element returned by Part's
    ''' ToXml.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttributeValue(currentElement, "PartId", PartId)
        SetAttributeValue(currentElement, "PartTableId", CInt(PartTableId))
        SetAttributeValue(currentElement, "PartRecordId", PartRecordId)
        SetAttributeValue(currentElement, "TableId", CInt(TableId))
        SetAttributeValue(currentElement, "RecordId", RecordID)
        SetAttributeValue(currentElement, "DisplayName", DisplayName)


        Return currentElement

    End Function

End Class
End Namespace
