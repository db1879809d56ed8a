' Represents an email address tied to a record in a table, with a flag for whether it is the
' primary one, and a binding list of such addresses. FromXml and ToXml map each property to an
' attribute with the same Pascal-case name as the property. In both directions the base class
' handles its own part of the element first.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Objects
Public Class EmailAddress
    Inherits ObjectBase

#Region "Properties"
    Property TableId As TableId
    Property RecordId As Integer
    Property EmailAddressId As Integer
    Property Address As String
    Property EmailAddressTypeId As Integer
    Property [Primary] As Boolean
#End Region

    Public Sub New()

    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        Me.EmailAddressId = Me.GetAttributeValueInteger(currentElement, "EmailAddressId")
        Me.Address = Me.GetAttributeValueString(currentElement, "Address")
        Me.EmailAddressTypeId = Me.GetAttributeValueInteger(currentElement, "EmailAddressTypeId")
        Me.RecordId = Me.GetAttributeValueInteger(currentElement, "RecordId")
        ' The integer read here is converted implicitly to the TableId enum. ToXml writes it back
        ' with CInt, so the attribute holds the number, for example 3, rather than a member name.
        Me.TableId = Me.GetAttributeValueInteger(currentElement, "TableId")
        Me.Primary = Me.GetAttributeValueBoolean(currentElement, "Primary")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As XmlElement

        currentElement = MyBase.ToXml(parentElement)

        ' Attribute names are case-sensitive and must match FromXml exactly. Their order in the
        ' element does not matter, because FromXml reads each one by name.
        Me.SetAttributeValue(currentElement, "EmailAddressId", Me.EmailAddressId)
        Me.SetAttributeValue(currentElement, "Address", Me.Address)
        Me.SetAttributeValue(currentElement, "EmailAddressTypeId", Me.EmailAddressTypeId)
        Me.SetAttributeValue(currentElement, "TableId", CInt(Me.TableId))
        Me.SetAttributeValue(currentElement, "RecordId", Me.RecordId)
        Me.SetAttributeValue(currentElement, "Primary", Me.Primary)

        Return currentElement
    End Function
End Class

Public Class EmailAddressList
    Inherits BindingListBase(Of EmailAddress)

    Public Sub New()

    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub
End Class

End Namespace
