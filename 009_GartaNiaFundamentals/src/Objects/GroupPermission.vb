' Adds a group identifier to the shared permission record. ToXml writes it as "groupid" after the
' base attributes, and FromXml reads it back after the base fields are filled.
Namespace Objects
  Public Class GroupPermission
    Inherits PermissionBase

    Private _groupId As Integer

    Public Property GroupId As Integer
      Get
        Return _groupId
      End Get
      Set(value As Integer)
        _groupId = value
      End Set
    End Property
    Public Sub New()

    End Sub
    Public Sub New(TransactionUserId As Integer)
      Me.New()
      ' The parameter has the same name as the inherited property, so Me. is needed to reach the
      ' property.
      Me.TransactionUserId = TransactionUserId
    End Sub

    Public Sub New(xmlElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(xmlElement)
    End Sub

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ToXml = MyBase.ToXml(parentElement)
      SetAttributeValue(ToXml, "groupid", _groupId)
    End Function

    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      _groupId = GetAttributeValueInteger(currentElement, "groupid")
    End Sub
  End Class
End Namespace
