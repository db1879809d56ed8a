' Describes a person with names, an id, a parent reference and three child lists of email
' addresses, postal addresses and phone numbers. ToXml writes the scalar fields as attributes and
' then lets each list write itself under the person's element. FromXml reads the attributes back
' and hands each child element to the list whose type name matches that element's name. The
' PrimaryAddress, PrimaryPhoneNumber and PrimaryEmailAddress getters scan those lists for the
' first entry flagged Primary.
Namespace Objects
  <Obsolete("Person class has been obsolete in scope of 3886 task")>
  Public Class Person
    Inherits ObjectBase

    Private _DisplayName As String
    Private _FirstName As String
    Private _LastName As String
    Private _PersonId As Integer
    Private _ParentId As Integer
    Private _ParentNodeType As Integer
    ''' <summary>
    ''' The three lists are created along with the object, so ToXml, FromXml and the Primary getters
    ''' have a list to work on without any setup.
    ''' </summary>
    Private _PhoneNumbers As New PhoneList
    Private _EmailAddresses As New EmailAddressList
    Private _Addresses As New AddressList

    <Obsolete("Constructor of this class has been obsolete in scope of 3886 task")>
    Public Sub New()
      MyBase.New()
    End Sub

    <Obsolete("Constructor of this class has been obsolete in scope of 3886 task")>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(currentElement)
    End Sub

    <Obsolete("DisplayName property has been obsolete in scope of 3886 task")>
    Public Property DisplayName() As String
      Get
        Return _DisplayName
      End Get
      Set(ByVal Value As String)
        _DisplayName = Value
      End Set
    End Property

    <Obsolete("FirstName property has been obsolete in scope of 3886 task")>
    Public Property FirstName() As String
      Get
        Return _FirstName
      End Get
      Set(ByVal Value As String)
        _FirstName = Value
      End Set
    End Property

    <Obsolete("LastName property has been obsolete in scope of 3886 task")>
    Public Property LastName() As String
      Get
        Return _LastName
      End Get
      Set(ByVal Value As String)
        _LastName = Value
      End Set
    End Property

    <Obsolete("PersonId property has been obsolete in scope of 3886 task")>
    Public Property PersonId() As Integer
      Get
        Return _PersonId
      End Get
      Set(ByVal Value As Integer)
        _PersonId = Value
      End Set
    End Property

    <Obsolete("ParentId property has been obsolete in scope of 3886 task")>
    Public Property ParentId() As Integer
      Get
        Return _ParentId
      End Get
      Set(ByVal Value As Integer)
        _ParentId = Value
      End Set
    End Property

    <Obsolete("ParentNodeType property has been obsolete in scope of 3886 task")>
    Public Property ParentNodeType() As Integer
      Get
        Return _ParentNodeType
      End Get
      Set(ByVal Value As Integer)
        _ParentNodeType = Value
      End Set
    End Property

    <Obsolete("PhoneNumbers property has been obsolete in scope of 3886 task")>
    Public Property PhoneNumbers() As PhoneList
      Get
        Return _PhoneNumbers
      End Get
      Set(ByVal Value As PhoneList)
        _PhoneNumbers = Value
      End Set
    End Property

    <Obsolete("EmailAddresses property has been obsolete in scope of 3886 task")>
    Public Property EmailAddresses() As EmailAddressList
      Get
        Return _EmailAddresses
      End Get
      Set(ByVal Value As EmailAddressList)
        _EmailAddresses = Value
      End Set
    End Property

    <Obsolete("Addresses property has been obsolete in scope of 3886 task")>
    Public Property Addresses() As AddressList
      Get
        Return _Addresses
      End Get
      Set(ByVal Value As AddressList)
        _Addresses = Value
      End Set
    End Property

    <Obsolete("PrimaryAddress property has been obsolete in scope of 3886 task")>
    Public ReadOnly Property PrimaryAddress() As Address
      Get
        ' Returns the first address in list order whose Primary is True. If none is, the getter
        ' ends without a Return and yields Nothing, and the phone and email getters below work the
        ' same way.
        For Each o As Address In _Addresses
          If o.Primary Then
            Return o
          End If
        Next
      End Get
    End Property

    <Obsolete("PrimaryPhoneNumber property has been obsolete in scope of 3886 task")>
    Public ReadOnly Property PrimaryPhoneNumber() As Phone
      Get
        For Each o As Phone In _PhoneNumbers
          If o.Primary Then
            Return o
          End If
        Next
      End Get
    End Property

    <Obsolete("PrimaryEmailAddress property has been obsolete in scope of 3886 task")>
    Public ReadOnly Property PrimaryEmailAddress() As EmailAddress
      Get
        For Each o As EmailAddress In _EmailAddresses
          If o.Primary Then
            Return o
          End If
        Next
      End Get
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ToXml = MyBase.ToXml(parentElement)
      ' Attributes use the names FromXml reads back, such as PersonId, so renaming one here means
      ' changing FromXml to match.
      SetAttributeValue(ToXml, "PersonId", _PersonId)
      SetAttributeValue(ToXml, "LastName", _LastName)
      SetAttributeValue(ToXml, "FirstName", _FirstName)
      SetAttributeValue(ToXml, "DisplayName", _DisplayName)
      SetAttributeValue(ToXml, "ParentId", _ParentId)
      SetAttributeValue(ToXml, "ParentNodeType", _ParentNodeType)
      ' Each list receives the person's element as its parent and nothing is appended here, so
      ' where its output goes is left to the list's own ToXml.
      _EmailAddresses.ToXml(ToXml)
      _Addresses.ToXml(ToXml)
      _PhoneNumbers.ToXml(ToXml)
    End Function

    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      _PersonId = GetAttributeValueInteger(currentElement, "PersonId")
      _LastName = GetAttributeValueString(currentElement, "LastName")
      _FirstName = GetAttributeValueString(currentElement, "FirstName")
      _DisplayName = GetAttributeValueString(currentElement, "DisplayName")
      _ParentId = GetAttributeValueInteger(currentElement, "ParentId")
      _ParentNodeType = GetAttributeValueInteger(currentElement, "ParentNodeType")
      ' Every child node is cast to XmlElement, so the person element must contain only element
      ' children. Each child is matched by name against the list class names, such as "PhoneList",
      ' and children with other names are ignored.
      For Each lElement As System.Xml.XmlElement In currentElement.ChildNodes
        Select Case lElement.Name
          ' Matching on GetType(...).Name ties the XML element name to the class name, so renaming
          ' EmailAddressList, AddressList or PhoneList changes which elements are recognized.
          Case GetType(EmailAddressList).Name
            ' The child element is read into the list that already exists, not into a new one.
            _EmailAddresses.FromXml(lElement)
          Case GetType(AddressList).Name
            _Addresses.FromXml(lElement)
          Case GetType(PhoneList).Name
            _PhoneNumbers.FromXml(lElement)
        End Select
      Next
    End Sub

  End Class
End Namespace
