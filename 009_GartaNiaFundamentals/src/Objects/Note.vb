' Holds a note's id, table and record numbers, type, created and edited times with the matching
' user ids and login names, subject and body. FromXml and ToXml copy every field to and from
' attributes of one element named Note. The times are kept as UTC, and the *_LocalTime properties
' convert them in each direction. NoteList is a BindingListBase of notes that can also be filled
' from an XML element.
Imports System.Xml

Namespace Objects
  Public Class Note
    Inherits ObjectBase

    Private _id As Integer
    Private _tableId As Enums.TableId
    Private _recordId As Integer
    Private _type As Enums.NoteType

    Private _created As DateTime
    Private _edited As DateTime

    Private _createdBy As Integer
    Private _editedBy As Integer

    Private _createdByLoginName As String
    Private _editedByLoginName As String

    Private _subject As String
    Private _body As String

#Region "Constructors"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' FromXml runs ObjectBase's checks first. A Nothing element, or one not named Note, throws
    ''' before any field is set.
    ''' </summary>
    Public Sub New(ByVal xmlElement As XmlElement)
      FromXml(xmlElement)
    End Sub

#End Region

#Region "To and from XML"

    Public Overrides Sub FromXml(ByVal currentElement As XmlElement)
      MyBase.FromXml(currentElement)

      ' Each integer attribute goes through the strict reader, so a missing id, tableid, recordid,
      ' createdby or editedby attribute makes CInt fail on "".
      _id = GetAttributeValueInteger(currentElement, "id")
      ' The Integer is assigned to the enum field without a range check. Any number is accepted,
      ' even one that matches no member.
      _tableId = GetAttributeValueInteger(currentElement, "tableid")
      _recordId = GetAttributeValueInteger(currentElement, "recordid")
      ' ToXml writes the type as a number through a numeric overload. This reads that numeric text
      ' back and converts it implicitly to NoteType.
      _type = GetAttributeValue(currentElement, "type")

      ' ObjectBase's date reader parses the Z-suffixed text into local time, so ToUniversalTime
      ' restores the UTC value that was written.
      _created = GetAttributeValueDate(currentElement, "created").ToUniversalTime()
      _edited = GetAttributeValueDate(currentElement, "edited").ToUniversalTime()

      _createdBy = GetAttributeValueInteger(currentElement, "createdby")
      _editedBy = GetAttributeValueInteger(currentElement, "editedby")

      ' A missing login name, subject or body becomes "" here, never Nothing.
      _createdByLoginName = GetAttributeValueString(currentElement, "createdbyloginname")
      _editedByLoginName = GetAttributeValueString(currentElement, "editedbyloginname")

      _subject = GetAttributeValueString(currentElement, "subject")
      _body = GetAttributeValueString(currentElement, "body")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement
      ' The base creates the element named Note and appends it to parentElement. Every attribute
      ' below is added to that element.
      currentElement = MyBase.ToXml(parentElement)

      SetAttributeValue(currentElement, "id", _id)
      SetAttributeValue(currentElement, "tableid", _tableId)
      SetAttributeValue(currentElement, "recordid", _recordId)
      SetAttributeValue(currentElement, "type", _type)

      ' Dates are written to the whole second in the "u" pattern, so milliseconds are lost. The Z
      ' it appends is read back as UTC on load.
      SetAttributeValue(currentElement, "created", _created)
      SetAttributeValue(currentElement, "edited", _edited)

      SetAttributeValue(currentElement, "createdby", _createdBy)
      SetAttributeValue(currentElement, "editedby", _editedBy)

      SetAttributeValue(currentElement, "createdbyloginname", _createdByLoginName)
      SetAttributeValue(currentElement, "editedbyloginname", _editedByLoginName)

      SetAttributeValue(currentElement, "subject", _subject)
      SetAttributeValue(currentElement, "body", _body)

      Return currentElement
    End Function
#End Region

#Region "Properties"
    Public Property Id() As Integer
      Get
        Return _id
      End Get
      Set(ByVal Value As Integer)
        _id = Value
      End Set
    End Property

    Public Property TableId() As Enums.TableId
      Get
        Return _tableId
      End Get
      Set(ByVal Value As Enums.TableId)
        _tableId = Value
      End Set
    End Property

    Public Property RecordId() As Integer
      Get
        Return _recordId
      End Get
      Set(ByVal Value As Integer)
        _recordId = Value
      End Set
    End Property

    Public Property Type() As Enums.NoteType
      Get
        Return _type
      End Get
      Set(ByVal value As Enums.NoteType)
        _type = value
      End Set
    End Property

    ''' <summary>
    ''' The getter converts the stored UTC time to local time. The setter converts the input back to
    ''' UTC, so Created always holds the UTC form.
    ''' </summary>
    Public Property Created_LocalTime() As DateTime
      Get
        Return Created.ToLocalTime
      End Get
      Set(ByVal value As DateTime)
        Created = value.ToUniversalTime
      End Set
    End Property
    ''' <summary>
    ''' ToXml writes this value unchanged with a Z, so it is expected to hold UTC.
    ''' </summary>
    Public Property Created() As DateTime
      Get
        Return _created
      End Get
      Set(ByVal Value As DateTime)
        _created = Value
      End Set
    End Property

    Public Property Edited_LocalTime() As DateTime
      Get
        Return Edited.ToLocalTime
      End Get
      Set(ByVal value As DateTime)
        Edited = value.ToUniversalTime
      End Set
    End Property
    Public Property Edited() As DateTime
      Get
        Return _edited
      End Get
      Set(ByVal Value As DateTime)
        _edited = Value
      End Set
    End Property

    Public Property CreatedBy() As Integer
      Get
        Return _createdBy
      End Get
      Set(ByVal Value As Integer)
        _createdBy = Value
      End Set
    End Property

    Public Property EditedBy() As Integer
      Get
        Return _editedBy
      End Get
      Set(ByVal Value As Integer)
        _editedBy = Value
      End Set
    End Property

    Public Property CreatedByLoginName() As String
      Get
        Return _createdByLoginName
      End Get
      Set(ByVal Value As String)
        _createdByLoginName = Value
      End Set
    End Property

    Public Property EditedByLoginName() As String
      Get
        Return _editedByLoginName
      End Get
      Set(ByVal Value As String)
        _editedByLoginName = Value
      End Set
    End Property

    Public Property Subject() As String
      Get
        Return _subject
      End Get
      Set(ByVal Value As String)
        _subject = Value
      End Set
    End Property

    Public Property Body() As String
      Get
        Return _body
      End Get
      Set(ByVal Value As String)
        _body = Value
      End Set
    End Property
    ''' <summary>
    ''' The return values are label keys chosen by note type. Any other NoteType value leaves the
    ''' Select without a match, and the property returns Nothing.
    ''' </summary>
    Public ReadOnly Property TypeLabel() As String
      Get
        Select Case _type
          Case Fundamentals.Enums.NoteType.Private
            Return "@Note_Personal"
          Case Fundamentals.Enums.NoteType.Public
            Return "@Note_Public"
          Case Fundamentals.Enums.NoteType.ReadOnly
            Return "@Note_ReadOnly"
        End Select
      End Get
    End Property
#End Region
  End Class

  Public Class NoteList
    Inherits BindingListBase(Of Note)

    Public Sub New()
      MyBase.New()
    End Sub
    ''' <summary>
    ''' The element is passed to FromXml inherited from BindingListBase.
    ''' </summary>
    Public Sub New(ByVal currentElement As XmlElement)
      FromXml(currentElement)
    End Sub
  End Class
End Namespace
