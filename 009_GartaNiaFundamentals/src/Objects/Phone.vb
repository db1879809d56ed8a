' A phone number tied to a record in some table, with a type id and a primary flag, together with
' a bindable list of such phones. FromXml and ToXml first let the base class do its part and then
' map each field to an attribute of the same name. PhoneList's XML constructor fills the list
' through the base list's FromXml.
Namespace Objects
  <Obsolete("Phone class has been obsolete in scope of 3886 task")>
  Public Class Phone
    Inherits ObjectBase

    Private _TableId As Enums.TableId
    Private _RecordId As Integer
    Private _PhoneId As Integer
    Private _PhoneNumber As String
    Private _PhoneTypeId As Integer
    Private _Primary As Boolean

    Public Sub New()
      MyBase.new()
    End Sub

    Public Property TableId() As Enums.TableId
      Get
        Return _TableId
      End Get
      Set(ByVal Value As Enums.TableId)
        _TableId = Value
      End Set
    End Property

    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal Value As Integer)
        _RecordId = Value
      End Set
    End Property

    Public Property PhoneId() As Integer
      Get
        Return _PhoneId
      End Get
      Set(ByVal Value As Integer)
        _PhoneId = Value
      End Set
    End Property

    Public Property PhoneNumber() As String
      Get
        Return _PhoneNumber
      End Get
      Set(ByVal Value As String)
        _PhoneNumber = Value
      End Set
    End Property

    Public Property PhoneTypeId() As Integer
      Get
        Return _PhoneTypeId
      End Get
      Set(ByVal Value As Integer)
        _PhoneTypeId = Value
      End Set
    End Property

    Public Property Primary() As Boolean
      Get
        Return _Primary
      End Get
      Set(ByVal Value As Boolean)
        _Primary = Value
      End Set
    End Property

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(currentElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      _PhoneId = GetAttributeValueInteger(currentElement, "PhoneId")
      _PhoneNumber = GetAttributeValueString(currentElement, "PhoneNumber")
      _PhoneTypeId = GetAttributeValueInteger(currentElement, "PhoneTypeId")
      _RecordId = GetAttributeValueInteger(currentElement, "RecordId")
      ' The integer attribute is converted implicitly to the TableId enum.
      _TableId = GetAttributeValueInteger(currentElement, "TableId")
      ' Primary is the flag that Person's PrimaryPhoneNumber uses to pick the first primary phone
      ' in a list.
      _Primary = GetAttributeValueBoolean(currentElement, "Primary")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ToXml = MyBase.ToXml(parentElement)
      SetAttributeValue(ToXml, "PhoneId", _PhoneId)
      SetAttributeValue(ToXml, "PhoneNumber", _PhoneNumber)
      SetAttributeValue(ToXml, "PhoneTypeId", _PhoneTypeId)
      SetAttributeValue(ToXml, "TableId", _TableId)
      SetAttributeValue(ToXml, "RecordId", _RecordId)
      ' The Boolean is passed to SetAttributeValue as it is, while PermissionBase writes its flags
      ' as 1 or 0, and FromXml reads it back with GetAttributeValueBoolean.
      SetAttributeValue(ToXml, "Primary", _Primary)
    End Function

  End Class

  <Obsolete("PhoneList class has been obsolete in scope of 3886 task")>
  Public Class PhoneList
    Inherits BindingListBase(Of Phone)

    Public Sub New()
      MyBase.new()
    End Sub
    ''' <summary>
    ''' Builds an empty list and then loads it from the element through the base list's FromXml.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(currentElement)
    End Sub
  End Class
End Namespace
