' Adds a user identifier to the shared permission record, written as "userid" after the base
' attributes and read back after the base fields.
Namespace Objects
  Public Class UserPermission
    Inherits PermissionBase

    ''' <summary>
    ''' UserId is a public field rather than a property, unlike the inherited members.
    ''' </summary>
    Public UserId As Integer
    Public Sub New()

    End Sub
    Public Sub New(TransactionUserId As Integer)
      Me.New()
      Me.TransactionUserId = TransactionUserId
    End Sub

    Public Sub New(xmlElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(xmlElement)
    End Sub

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ToXml = MyBase.ToXml(parentElement)
      SetAttributeValue(ToXml, "userid", Me.UserId)
    End Function

    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      UserId = GetAttributeValueInteger(currentElement, "userid")
    End Sub
  End Class
End Namespace
