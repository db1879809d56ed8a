' Describes a date field in the metaform designer and carries its settings to and from XML.
' FromXml lets the base class read first and then loads the default-value kind, the default value
' and the pattern. ToXml adds the same three attributes to the element the base class returns, so
' the attribute names must match in both directions. AllowedEmptyDate is part of neither method
' and exists only in memory.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Objects.Designer.Xaml

  ''' <summary>
  ''' Temporal storage for metaform designer.
  ''' </summary>
  Public Class DateTimePicker

    Inherits XamlControl

    Private _AllowedEmptyDate As Boolean = True
    Private _DefaultValueType As DefaultDate = DefaultDate.NotSet
    Private _DefaultValue As Integer

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "Date"
      End Get
    End Property

    Public Property AllowedEmptyDate As Boolean
      Get
        Return _AllowedEmptyDate
      End Get
      Set(ByVal value As Boolean)
        _AllowedEmptyDate = value
      End Set
    End Property

    Public Property DefaultValueType As DefaultDate
      Get
        Return _DefaultValueType
      End Get
      Set(ByVal value As DefaultDate)
        _DefaultValueType = value
      End Set
    End Property

    Public Property DefaultValue As Integer
      Get
        Return _DefaultValue
      End Get
      Set(ByVal value As Integer)
        _DefaultValue = value
      End Set
    End Property

    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      ' A missing DefaultValueType attribute yields Today, not the NotSet a new object starts
      ' with, so loading XML that never set it changes the kind; the integer read is converted to
      ' DefaultDate implicitly.
      _DefaultValueType = GetAttributeValueInteger(currentElement, "DefaultValueType", DefaultDate.Today)
      _DefaultValue = GetAttributeValueInteger(currentElement, "DefaultValue", 0)
      _Pattern = GetAttributeValueString(currentElement, "pattern")
    End Sub

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim thisElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttributeValue(thisElement, "DefaultValueType", _DefaultValueType)
      SetAttributeValue(thisElement, "DefaultValue", _DefaultValue)
      SetAttributeValue(thisElement, "pattern", _Pattern)

      Return thisElement
    End Function

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Date
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@designer_date")
      End Get
    End Property

    ''' <summary>
    ''' Field initialisers run when the object is created even though this one is declared after the
    ''' methods, so an object never loaded from XML returns String.Empty here.
    ''' </summary>
    Private _Pattern As String = String.Empty
    Public Property Pattern As String
      Get
        Return _Pattern
      End Get
      Set(value As String)
        _Pattern = value
      End Set
    End Property
  End Class
End Namespace
