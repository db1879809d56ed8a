Imports System.Xml

Namespace Objects
  ''' <summary>
  ''' A folder record with creation and last-edit audit fields, all stored as attributes on one
  ''' element.
  ''' </summary>
  <Obsolete("OUFolder class has been obsolete in scope of 3886 task")>
  Public Class OUFolder : Inherits TreeElement

    '''<summary>Class OUFolder default constructor.</summary>
    Public Sub New()
      MyBase.New()
    End Sub

    '''<summary>Class OUFolder constructor that deserializes contents from the specified System.Xml.XmlElement.</summary>
    '''<param name="xmlElement">Object contents source</param>
    Public Sub New(xmlElement As XmlElement)
      Me.New()
      FromXml(xmlElement)
    End Sub

    '''<summary>Serializes class <see cref="OUFolder">OUFolder</see> object contents into the specified <see cref="XmlElement">XmlElement</see>.</summary>
    '''<param name="parentElement">Parent <see cref="XmlElement">XmlElement</see> to receive serialized object contents</param>
    '''<returns>Returns filled parentElement element.</returns>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      ' Attribute names here and in FromXml must match exactly, including case.
      ' "LastEditedByDisplayName" starts with a capital letter while the other names do not.
      ToXml = MyBase.ToXml(parentElement)
      ' The fields are declared further down the class. All thirteen are written, after whatever
      ' the base class writes.
      SetAttributeValue(ToXml, "id", _Id)
      SetAttributeValue(ToXml, "ouId", _OUId)
      SetAttributeValue(ToXml, "name", _Name)
      SetAttributeValue(ToXml, "sort", _Sort)
      SetAttributeValue(ToXml, "guid", _Guid)
      SetAttributeValue(ToXml, "created", _Created)
      SetAttributeValue(ToXml, "createdBy", _CreatedBy)
      SetAttributeValue(ToXml, "createdByName", _CreatedBy_Name)
      SetAttributeValue(ToXml, "createdByDisplayName", _CreatedBy_DisplayName)
      SetAttributeValue(ToXml, "lastEdited", _LastEdited)
      SetAttributeValue(ToXml, "lastEditedBy", _LastEditedBy)
      SetAttributeValue(ToXml, "lastEditedByName", _LastEditedBy_Name)
      SetAttributeValue(ToXml, "LastEditedByDisplayName", _LastEditedBy_DisplayName)
    End Function

    '''<summary>Deserializes the specified <see cref="XmlElement">element</see> contents into the class <see cref="OUFolder">OUFolder</see> object.</summary>
    '''<param name="currentElement">Object contents source</param>
    Public Overrides Sub FromXml(currentElement As XmlElement)
      ' The base state is read first, then the same thirteen attributes that ToXml writes.
      MyBase.FromXml(currentElement)
      ' Attributes
      _Id = GetAttributeValueInteger(currentElement, "id")
      _OUId = GetAttributeValueInteger(currentElement, "ouId")
      _Name = GetAttributeValue(currentElement, "name")
      _Sort = GetAttributeValueInteger(currentElement, "sort")
      _Guid = GetAttributeValue(currentElement, "guid")
      _Created = GetAttributeValueDate(currentElement, "created")
      _CreatedBy = GetAttributeValueInteger(currentElement, "createdBy")
      _CreatedBy_Name = GetAttributeValue(currentElement, "createdByName")
      _CreatedBy_DisplayName = GetAttributeValue(currentElement, "createdByDisplayName")
      _LastEdited = GetAttributeValueDate(currentElement, "lastEdited")
      _LastEditedBy = GetAttributeValueInteger(currentElement, "lastEditedBy")
      _LastEditedBy_Name = GetAttributeValue(currentElement, "lastEditedByName")
      _LastEditedBy_DisplayName = GetAttributeValue(currentElement, "LastEditedByDisplayName")
    End Sub

    Private _Created As Date
    '''<summary>created property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property Created As Date
      Get
        Return _Created
      End Get
      Set(value As Date)
        _Created = value
      End Set
    End Property
    ''' <summary>
    ''' Converts on the way in and on the way out, so Created holds UTC when set through this
    ''' property. With a local offset of +2 hours, setting 14:00 stores 12:00, and reading returns
    ''' 14:00 again.
    ''' </summary>
    Public Property Created_LocalTime As Date
      Get
        ' ToLocalTime treats an Unspecified Kind as UTC.
        Return Created.ToLocalTime
      End Get
      Set(value As Date)
        ' ToUniversalTime treats an Unspecified Kind as local time and leaves a Utc value
        ' unchanged.
        Created = value.ToUniversalTime
      End Set
    End Property

    Private _CreatedBy As Integer
    '''<summary>CreatedBy property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property CreatedBy As Integer
      Get
        Return _CreatedBy
      End Get
      Set(value As Integer)
        _CreatedBy = value
      End Set
    End Property

    Private _CreatedBy_Name As String
    '''<summary>Name of CreatedBy property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property CreatedBy_Name As String
      Get
        Return _CreatedBy_Name
      End Get
      Set(value As String)
        _CreatedBy_Name = value
      End Set
    End Property

    Private _CreatedBy_DisplayName As String
    '''<summary>DisplayName of CreatedBy property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property CreatedBy_DisplayName As String
      Get
        Return _CreatedBy_DisplayName
      End Get
      Set(value As String)
        _CreatedBy_DisplayName = value
      End Set
    End Property

    Private _LastEdited As Date
    '''<summary>LastEdited property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property LastEdited As Date
      Get
        Return _LastEdited
      End Get
      Set(value As Date)
        _LastEdited = value
      End Set
    End Property
    ''' <summary>
    ''' Same UTC-storing conversion as Created_LocalTime, applied to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime As Date
      Get
        Return LastEdited.ToLocalTime
      End Get
      Set(value As Date)
        LastEdited = value.ToUniversalTime
      End Set
    End Property

    Private _LastEditedBy As Integer
    '''<summary>LastEditedBy property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property LastEditedBy As Integer
      Get
        Return _LastEditedBy
      End Get
      Set(value As Integer)
        _LastEditedBy = value
      End Set
    End Property

    Private _LastEditedBy_Name As String
    '''<summary>Name of LastEditedBy property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property LastEditedBy_Name As String
      Get
        Return _LastEditedBy_Name
      End Get
      Set(value As String)
        _LastEditedBy_Name = value
      End Set
    End Property

    Private _LastEditedBy_DisplayName As String
    '''<summary>DisplayName of LastEditedBy property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property LastEditedBy_DisplayName As String
      Get
        Return _LastEditedBy_DisplayName
      End Get
      Set(value As String)
        _LastEditedBy_DisplayName = value
      End Set
    End Property

    Private _Id As Integer
    '''<summary>Id property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property Id As Integer
      Get
        Return _Id
      End Get
      Set(value As Integer)
        _Id = value
      End Set
    End Property

    Private _OUId As Integer
    '''<summary>OUId property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property OUId As Integer
      Get
        Return _OUId
      End Get
      Set(value As Integer)
        _OUId = value
      End Set
    End Property

    Private _Name As String
    '''<summary>Name property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property Name As String
      Get
        Return _Name
      End Get
      Set(value As String)
        _Name = value
      End Set
    End Property

    Private _Sort As Integer
    '''<summary>Sort property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property Sort As Integer
      Get
        Return _Sort
      End Get
      Set(value As Integer)
        _Sort = value
      End Set
    End Property

    ''' <summary>
    ''' Kept as text. No format is checked here or in FromXml.
    ''' </summary>
    Private _Guid As String
    '''<summary>Guid property of class <see cref="OUFolder">OUFolder</see></summary>
    Public Property Guid As String
      Get
        Return _Guid
      End Get
      Set(value As String)
        _Guid = value
      End Set
    End Property

  End Class
End Namespace
