' Holds an organizational unit's identity, ordering and audit fields and round-trips them through
' the attributes of one XML element. ToXml gets the element from the base TreeElement and writes
' each field onto it as an attribute, and FromXml lets the base read its part before reading the
' same attribute names back into the fields. The XML-taking constructor pairs base setup with
' FromXml. The _LocalTime properties keep no state of their own and only convert the stored
' Created and LastEdited values.
Imports System.Xml

Namespace Objects
  ''' <summary>
  ''' An organizational unit saved as attributes on its element. XML attribute names are case
  ''' sensitive. LastEditedByDisplayName starts with a capital L in both ToXml and FromXml, unlike
  ''' the others, so change both together.
  ''' </summary>
  <Obsolete("OU class has been obsolete in scope of 3886 task")>
  Public Class OU
    Inherits GartaNia.Fundamentals.Objects.TreeElement

    ''' <summary>
    ''' Each field backs exactly one property and one attribute, so adding a field means touching
    ''' the property region, ToXml and FromXml together.
    ''' </summary>
    Private _Id As Integer
    Private _Name As String
    Private _Sort As Double
    Private _Guid As String
    Private _Created As System.DateTime
    Private _CreatedBy As Integer
    Private _CreatedBy_Name As String
    Private _CreatedBy_DisplayName As String
    ''' <summary>
    ''' Read and written by LastEdited_LocalTime through the LastEdited property, so this field is
    ''' the only store for both views.
    ''' </summary>
    Private _LastEdited As System.DateTime
    Private _LastEditedBy As Integer
    Private _LastEditedBy_Name As String
    Private _LastEditedBy_DisplayName As String

#Region "Constructors"
    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As XmlElement)
      ' Runs the parameterless constructor first, so base setup happens before FromXml fills the
      ' fields.
      Me.New()
      FromXml(xmlElement)
    End Sub
#End Region

#Region "Properties"
    'OU properties
    Public Property Id() As Integer
      Get
        Return _Id
      End Get
      Set(ByVal Value As Integer)
        _Id = Value
      End Set
    End Property

    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal Value As String)
        _Name = Value
      End Set
    End Property

    Public Property Sort() As Double
      Get
        Return _Sort
      End Get
      Set(ByVal Value As Double)
        _Sort = Value
      End Set
    End Property

    Public Property Guid() As String
      Get
        Return _Guid
      End Get
      Set(ByVal Value As String)
        _Guid = Value
      End Set
    End Property

    ''' <summary>
    ''' Created holds UTC, and this property converts at the boundary. ToLocalTime treats a value of
    ''' Unspecified kind as UTC.
    ''' </summary>
    Public Property Created_LocalTime() As Date
      Get
        Return Created.ToLocalTime
      End Get
      Set(ByVal Value As Date)
        ' ToUniversalTime treats a value of Local or Unspecified kind as local time, so in a UTC+2
        ' zone a 10:00 input is stored as 08:00. A value already of Utc kind is kept unchanged.
        Created = Value.ToUniversalTime
      End Set
    End Property

    Public Property Created() As Date
      Get
        Return _Created
      End Get
      Set(ByVal Value As Date)
        _Created = Value
      End Set
    End Property

    Public Property CreatedBy() As Integer
      Get
        Return _CreatedBy
      End Get
      Set(ByVal Value As Integer)
        _CreatedBy = Value
      End Set
    End Property

    Public Property CreatedBy_Name() As String
      Get
        Return _CreatedBy_Name
      End Get
      Set(ByVal Value As String)
        _CreatedBy_Name = Value
      End Set
    End Property

    Public Property CreatedBy_DisplayName() As String
      Get
        Return _CreatedBy_DisplayName
      End Get
      Set(ByVal Value As String)
        _CreatedBy_DisplayName = Value
      End Set
    End Property

    ''' <summary>
    ''' LastEdited holds UTC in the same way as Created.
    ''' </summary>
    Public Property LastEdited_LocalTime() As Date
      Get
        Return LastEdited.ToLocalTime
      End Get
      Set(ByVal Value As Date)
        ' Converts the same way as Created_LocalTime. In a UTC+2 zone, setting 10:00 stores 08:00,
        ' and the getter returns 10:00 again.
        LastEdited = Value.ToUniversalTime
      End Set
    End Property

    ''' <summary>
    ''' Takes the value as given with no conversion, so callers setting it directly must pass UTC
    ''' for LastEdited_LocalTime to show the right local time.
    ''' </summary>
    Public Property LastEdited() As Date
      Get
        Return _LastEdited
      End Get
      Set(ByVal Value As Date)
        _LastEdited = Value
      End Set
    End Property

    Public Property LastEditedBy() As Integer
      Get
        Return _LastEditedBy
      End Get
      Set(ByVal Value As Integer)
        _LastEditedBy = Value
      End Set
    End Property

    Public Property LastEditedBy_Name() As String
      Get
        Return _LastEditedBy_Name
      End Get
      Set(ByVal Value As String)
        _LastEditedBy_Name = Value
      End Set
    End Property

    Public Property LastEditedBy_DisplayName() As String
      Get
        Return _LastEditedBy_DisplayName
      End Get
      Set(ByVal Value As String)
        _LastEditedBy_DisplayName = Value
      End Set
    End Property
#End Region

#Region "To and from XML"

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ' The base call supplies the element this method fills. All attributes go onto that same
      ' element, which is then returned to the caller.
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttributeValue(currentElement, "id", _Id)
      SetAttributeValue(currentElement, "name", _Name)
      SetAttributeValue(currentElement, "sort", _Sort)
      SetAttributeValue(currentElement, "guid", _Guid)
      ' Writes the raw stored values, not the local-time views, so the XML carries whatever
      ' Created and LastEdited hold.
      SetAttributeValue(currentElement, "created", _Created)
      SetAttributeValue(currentElement, "createdBy", _CreatedBy)
      SetAttributeValue(currentElement, "createdByName", _CreatedBy_Name)
      SetAttributeValue(currentElement, "createdByDisplayName", _CreatedBy_DisplayName)
      SetAttributeValue(currentElement, "lastEdited", _LastEdited)
      SetAttributeValue(currentElement, "lastEditedBy", _LastEditedBy)
      SetAttributeValue(currentElement, "lastEditedByName", _LastEditedBy_Name)
      SetAttributeValue(currentElement, "LastEditedByDisplayName", _LastEditedBy_DisplayName)

      Return currentElement
    End Function

    Public Overrides Sub FromXml(ByVal currentElement As XmlElement)
      ' Base state is read first, matching ToXml, where the base writes before this class adds its
      ' attributes.
      MyBase.FromXml(currentElement)

      ' Assigns straight to the fields, bypassing the property setters, so no time conversion or
      ' other setter logic runs while loading.
      _Id = GetAttributeValueInteger(currentElement, "id")
      _Name = GetAttributeValue(currentElement, "name")
      _Sort = GetAttributeValueDouble(currentElement, "sort")
      _Guid = GetAttributeValue(currentElement, "guid")
      ' Loaded into the raw field and treated as the stored UTC value. Only Created_LocalTime
      ' converts it, on access.
      _Created = GetAttributeValueDate(currentElement, "created")
      _CreatedBy = GetAttributeValueInteger(currentElement, "createdBy")
      _CreatedBy_Name = GetAttributeValue(currentElement, "createdByName")
      _CreatedBy_DisplayName = GetAttributeValue(currentElement, "createdByDisplayName")
      _LastEdited = GetAttributeValueDate(currentElement, "lastEdited")
      _LastEditedBy = GetAttributeValueInteger(currentElement, "lastEditedBy")
      _LastEditedBy_Name = GetAttributeValue(currentElement, "lastEditedByName")
      _LastEditedBy_DisplayName = GetAttributeValue(currentElement, "LastEditedByDisplayName")
    End Sub

#End Region

  End Class



End Namespace
