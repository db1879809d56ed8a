' Holds a link between two records, each named by a table and a record id, with a display name,
' plus a list that rebuilds such links from XML. PartList reads each child's PartTableId and
' builds a CompanyPart, UserPart or PersonPart from it, so that subclass's FromXml decides how the
' child is read. Part's own FromXml and ToXml use the same six attribute names, so what ToXml
' writes, FromXml reads back field for field.
Namespace Objects

  Public Class Part
    Inherits ObjectBase

    Private _PartId As Integer
    Private _TableId As Enums.TableId
    Private _RecordId As Integer
    Private _PartTableId As Enums.TableId
    Private _PartRecordId As Integer
    Private _DisplayName As String

    Public Property PartId() As Integer
      Get
        Return _PartId
      End Get
      Set(ByVal Value As Integer)
        _PartId = Value
      End Set
    End Property

    Public Sub New()
      MyBase.new()
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(currentElement)
    End Sub

    Public Property TableId() As Enums.TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As Enums.TableId)
        _TableId = value
      End Set
    End Property

    Public Property RecordID() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal Value As Integer)
        _RecordId = Value
      End Set
    End Property

    Public Property PartTableId() As Enums.TableId
      Get
        Return _PartTableId
      End Get
      Set(ByVal value As Enums.TableId)
        _PartTableId = value
      End Set
    End Property

    Public Property PartRecordId() As Integer
      Get
        Return _PartRecordId
      End Get
      Set(ByVal Value As Integer)
        _PartRecordId = Value
      End Set
    End Property

    Public Property DisplayName() As String
      Get
        Return _DisplayName
      End Get
      Set(ByVal Value As String)
        _DisplayName = Value
      End Set
    End Property

#Region "XML"
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      ' The integer from the attribute is converted implicitly to the TableId enum, and a number
      ' with no matching member is kept as it is.
      _TableId = GetAttributeValueInteger(currentElement, "TableId")
      _RecordId = GetAttributeValueInteger(currentElement, "RecordId")
      _PartTableId = GetAttributeValueInteger(currentElement, "PartTableId")
      _PartRecordId = GetAttributeValueInteger(currentElement, "PartRecordId")
      _PartId = GetAttributeValueInteger(currentElement, "PartId")
      _DisplayName = GetAttributeValueString(currentElement, "DisplayName")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ToXml = MyBase.ToXml(parentElement)
      SetAttributeValue(ToXml, "PartId", _PartId)
      SetAttributeValue(ToXml, "PartTableId", _PartTableId)
      SetAttributeValue(ToXml, "PartRecordId", _PartRecordId)
      SetAttributeValue(ToXml, "TableId", _TableId)
      SetAttributeValue(ToXml, "RecordId", _RecordId)
      SetAttributeValue(ToXml, "DisplayName", _DisplayName)
    End Function
#End Region
  End Class

  Public Class PartList
    Inherits BindingListBase(Of Part)

    Public Sub New()
      MyBase.new()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
      Me.New()
      ' Each child must be an element that carries a PartTableId attribute, because the loop casts
      ' every child node to XmlElement and reads that attribute's Value without a check.
      If xmlElement.HasChildNodes Then
        If xmlElement.ChildNodes.Count Then
          For Each currentElement As System.Xml.XmlElement In xmlElement.ChildNodes
            ' Children whose PartTableId matches none of the three cases are skipped, so the list
            ' can hold fewer items than the element has children. For example, a child whose value
            ' equals Companies becomes a CompanyPart built from that child.
            Select Case CType(CInt(currentElement.Attributes("PartTableId").Value), Fundamentals.Enums.TableId)
              Case Enums.TableId.Companies
                Me.Add(New GartaNia.Fundamentals.Objects.CompanyPart(currentElement))
              Case Enums.TableId.Users
                Me.Add(New GartaNia.Fundamentals.Objects.UserPart(currentElement))
              Case Enums.TableId.People
                Me.Add(New GartaNia.Fundamentals.Objects.PersonPart(currentElement))
            End Select
          Next
        End If
      End If
    End Sub

  End Class
End Namespace
