' Holds one document row in memory and moves it to and from an XmlElement. The element constructor
' and FromXml copy attributes into the backing fields, and ToXml writes the same fields back as
' attributes onto the element the base class produces. Most properties wrap these fields directly;
' a few derive values on read, such as the local-time views, the file size text, the merge kind
' chosen from the extension and the short document number. DocumentList is a binding list of these
' rows that can also be filled from XML.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports System.Xml

Namespace Objects

  ''' <summary>
  ''' The Document represents a document table row
  ''' </summary>
  Partial Public Class Document
    Inherits GartaNia.Fundamentals.Objects.ObjectBase
    Implements ICustomData, IEditableObject

#Region " Variables"
    ''' <summary>
    ''' File size in bytes; VB names are not case-sensitive, so the _fileSize used in FromXml and
    ''' ToXml is this same field.
    ''' </summary>
    Private _FileSize As Integer ' The size in bytes
#End Region

#Region " Constructor "
    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor first, then loads state; FromXml is overridable, so a
    ''' subclass override runs here before that subclass's own field initialisers and constructor
    ''' body.
    ''' </summary>
    Public Sub New(ByVal currentElement As XmlElement)
      MyClass.New()
      FromXml(currentElement)
    End Sub

    ''' <summary>
    ''' Backing fields for the serialised row; the string fields with initialisers start as empty
    ''' strings, while the *_Name and *_DisplayName fields start as Nothing until set or read from
    ''' XML.
    ''' </summary>
    Private _id As Integer
    Private _parentId As Integer
    Private _parentType As NodeType
    Private _fileId As Integer
    Private _year As Integer
    Private _sequence As Integer
    Private _title As String = ""
    Private _documentTypeId As Integer
    Private _guid As String = ""
    Private _checkOutPath As String = ""
    Private _checkOutToId As Integer
    Private _documentStoreId As Integer
    Private _deleted As Boolean
    Private _name As String = ""
    Private _extension As String = ""
    ''' <summary>
    ''' NearestOUName is neither read by FromXml nor written by ToXml, so it exists only in memory.
    ''' </summary>
    Private _nearestOUName As String = ""
    Private _customData As String = ""
    Private _created As DateTime
    Private _createdBy As Integer
    Private _createdBy_Name As String
    Private _createdBy_DisplayName As String
    Private _lastEdited As DateTime
    Private _lastEditedBy As Integer
    Private _lastEditedBy_Name As String
    Private _lastEditedBy_DisplayName As String
    Private _rank As Integer
    Private _lastUsed As DateTime
    Private _isLockedBy As Integer
    ''' <summary>
    ''' Summary, Link and LinkType, like NearestOUName, are absent from FromXml and ToXml and start
    ''' as Nothing or the enum's zero value.
    ''' </summary>
    Private _Summary As String
    Private _Link As String
    Private _LinkType As Enums.LinkType

    ''' <summary>
    ''' The base class reads its own attributes first; then each field takes the attribute whose
    ''' name ToXml writes, including the capitalised DocumentTypeId and LastEditedByDisplayName, so
    ''' renaming one side alone loses that value on the next load.
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As XmlElement)
      MyBase.FromXml(currentElement)

      _id = GetAttributeValueInteger(currentElement, "id")
      _parentId = GetAttributeValueInteger(currentElement, "parentId")
      ' The integer read is converted implicitly to NodeType; the same happens for _type further
      ' down.
      _parentType = GetAttributeValueInteger(currentElement, "parentType")
      _fileId = GetAttributeValueInteger(currentElement, "fileId")
      _year = GetAttributeValueInteger(currentElement, "year")
      _sequence = GetAttributeValueInteger(currentElement, "sequence")
      _title = GetAttributeValue(currentElement, "title")
      _documentTypeId = GetAttributeValueInteger(currentElement, "DocumentTypeId")
      _guid = GetAttributeValue(currentElement, "guid")
      _checkOutPath = GetAttributeValue(currentElement, "checkOutPath")
      _checkOutToId = GetAttributeValueInteger(currentElement, "checkOutToId")
      _documentStoreId = GetAttributeValueInteger(currentElement, "documentStoreId")
      _deleted = GetAttributeValueBoolean(currentElement, "deleted")
      _name = GetAttributeValue(currentElement, "name")
      _extension = GetAttributeValue(currentElement, "extension")
      _customData = GetAttributeValue(currentElement, "customData")

      _isLockedBy = GetAttributeValueInteger(currentElement, "isLockedBy")

      _created = GetAttributeValueDate(currentElement, "created")
      _createdBy = GetAttributeValueInteger(currentElement, "createdBy")
      _createdBy_Name = GetAttributeValue(currentElement, "createdByName")
      _createdBy_DisplayName = GetAttributeValue(currentElement, "createdByDisplayName")

      _lastEdited = GetAttributeValueDate(currentElement, "lastEdited")
      _lastEditedBy = GetAttributeValueInteger(currentElement, "lastEditedBy")
      _lastEditedBy_Name = GetAttributeValue(currentElement, "lastEditedByName")
      _lastEditedBy_DisplayName = GetAttributeValue(currentElement, "LastEditedByDisplayName")

      _lastUsed = GetAttributeValueDate(currentElement, "lastUsed")
      _rank = GetAttributeValueInteger(currentElement, "rank")
      _type = GetAttributeValueInteger(currentElement, "type")
      _templateId = GetAttributeValueInteger(currentElement, "templateId")
      ' This assigns the _FileSize field declared at the top of the class, since the two spellings
      ' differ only in case.
      _fileSize = GetAttributeValueInteger(currentElement, "fileSize")

      ' Description and DefaultNameFormat are replaced only when their attribute exists, so a
      ' missing attribute keeps the current value (Nothing and String.Empty on a new object),
      ' while ToXml writes both unconditionally.
      If currentElement.Attributes("description") IsNot Nothing Then
        Description = GetAttributeValue(currentElement, "description")
      End If

      If currentElement.Attributes("defaultNameFormat") IsNot Nothing Then
        DefaultNameFormat = GetAttributeValueString(currentElement, "defaultNameFormat")
      End If

    End Sub

    ''' <summary>
    ''' Builds on the element returned by the base class and adds one attribute per serialised
    ''' field, in the same grouping FromXml reads them.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim thisElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttributeValue(thisElement, "id", _id)
      SetAttributeValue(thisElement, "parentId", _parentId)
      SetAttributeValue(thisElement, "parentType", _parentType)
      SetAttributeValue(thisElement, "fileId", _fileId)
      SetAttributeValue(thisElement, "year", _year)
      SetAttributeValue(thisElement, "sequence", _sequence)
      SetAttributeValue(thisElement, "title", _title)
      SetAttributeValue(thisElement, "DocumentTypeId", _documentTypeId)
      SetAttributeValue(thisElement, "guid", _guid)
      SetAttributeValue(thisElement, "checkOutPath", _checkOutPath)
      SetAttributeValue(thisElement, "checkOutToId", _checkOutToId)
      SetAttributeValue(thisElement, "documentStoreId", _documentStoreId)
      SetAttributeValue(thisElement, "deleted", _deleted)
      SetAttributeValue(thisElement, "name", _name)
      SetAttributeValue(thisElement, "extension", _extension)
      SetAttributeValue(thisElement, "customData", _customData)

      SetAttributeValue(thisElement, "isLockedBy", _isLockedBy)

      ' Date values are written as stored, without the conversion the *_LocalTime properties
      ' apply.
      SetAttributeValue(thisElement, "created", _created)
      SetAttributeValue(thisElement, "createdBy", _createdBy)
      SetAttributeValue(thisElement, "createdByName", _createdBy_Name)
      SetAttributeValue(thisElement, "createdByDisplayName", _createdBy_DisplayName)

      SetAttributeValue(thisElement, "lastEdited", _lastEdited)
      SetAttributeValue(thisElement, "lastEditedBy", _lastEditedBy)
      SetAttributeValue(thisElement, "lastEditedByName", _lastEditedBy_Name)
      SetAttributeValue(thisElement, "LastEditedByDisplayName", _lastEditedBy_DisplayName)

      SetAttributeValue(thisElement, "lastUsed", _lastUsed)
      SetAttributeValue(thisElement, "rank", _rank)
      SetAttributeValue(thisElement, "type", _type)
      SetAttributeValue(thisElement, "templateId", _templateId)
      SetAttributeValue(thisElement, "fileSize", _fileSize)
      SetAttributeValue(thisElement, "description", Description)
      SetAttributeValue(thisElement, "defaultNameFormat", DefaultNameFormat)

      Return thisElement
    End Function

#End Region

#Region " Properties"

    ''' <summary>
    ''' Formats _FileSize through FileSizeToString on every read; the setter discards its value, so
    ''' the text changes only through FileSize.
    ''' </summary>
    Public Property FileSizeString As String
      Get
        Return GartaNia.Fundamentals.Functions.String.FileSizeToString(_FileSize)
      End Get
      Set(ByVal value As String)
      End Set
    End Property

    Public Property FileSize As Integer
      Get
        Return _FileSize
      End Get
      Set(ByVal value As Integer)
        _FileSize = value
      End Set
    End Property

    Private _type As GartaNia.Fundamentals.Enums.DocumentType
    ''' <summary>
    ''' Represents if this is a normal document, template, or meta-form
    ''' </summary>
    Public Property Type As GartaNia.Fundamentals.Enums.DocumentType
      Get
        Return _type
      End Get
      Set(ByVal value As GartaNia.Fundamentals.Enums.DocumentType)
        _type = value
      End Set
    End Property

    Private _templateId As Integer
    Public Property TemplateId As Integer
      Get
        Return _templateId
      End Get
      Set(ByVal value As Integer)
        _templateId = value
      End Set
    End Property

    Public Property Rank As Integer
      Get
        Return _rank
      End Get
      Set(ByVal value As Integer)
        _rank = value
      End Set
    End Property

    Public Property LastUsed As DateTime
      Get
        Return _lastUsed
      End Get
      Set(ByVal value As DateTime)
        _lastUsed = value
      End Set
    End Property

    Public Property Created As DateTime
      Get
        Return _created
      End Get
      Set(ByVal value As DateTime)
        _created = value
      End Set
    End Property

    ''' <summary>
    ''' Reads Created through DateTime.ToLocalTime and stores assignments through ToUniversalTime,
    ''' so Created is kept in universal time: at UTC+2 a stored 10:00 reads as 12:00, and assigning
    ''' 12:00 stores 10:00. An Unspecified Kind is treated as UTC by ToLocalTime and as local by
    ''' ToUniversalTime.
    ''' </summary>
    Public Property Created_LocalTime As DateTime
      Get
        Return Created.ToLocalTime
      End Get
      Set(ByVal value As DateTime)
        Created = value.ToUniversalTime
      End Set
    End Property

    Public Property CreatedBy As Integer
      Get
        Return _createdBy
      End Get
      Set(ByVal value As Integer)
        _createdBy = value
      End Set
    End Property

    Public Property CreatedBy_Name As String
      Get
        Return _createdBy_Name
      End Get
      Set(ByVal value As String)
        _createdBy_Name = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the display name of the user that created the document
    ''' </summary>
    Public Property CreatedBy_DisplayName As String
      Get
        Return _createdBy_DisplayName
      End Get
      Set(ByVal value As String)
        _createdBy_DisplayName = value
      End Set
    End Property

    Public Property LastEdited As DateTime
      Get
        Return _lastEdited
      End Get
      Set(ByVal value As DateTime)
        _lastEdited = value
      End Set
    End Property

    ''' <summary>
    ''' Same conversion pair as Created_LocalTime, applied to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime As DateTime
      Get
        Return LastEdited.ToLocalTime
      End Get
      Set(ByVal value As DateTime)
        LastEdited = value.ToUniversalTime
      End Set
    End Property

    Public Property LastEditedBy As Integer
      Get
        Return _lastEditedBy
      End Get
      Set(ByVal value As Integer)
        _lastEditedBy = value
      End Set
    End Property

    Public Property LastEditedBy_Name As String
      Get
        Return _lastEditedBy_Name
      End Get
      Set(ByVal value As String)
        _lastEditedBy_Name = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the userdisplayname of the user that last edited the document
    ''' </summary>
    Public Property LastEditedBy_DisplayName As String
      Get
        Return _lastEditedBy_DisplayName
      End Get
      Set(ByVal value As String)
        _lastEditedBy_DisplayName = value
      End Set
    End Property

#End Region

#Region " Public Methods "
    Public Property Id As Integer
      Get
        Return _id
      End Get
      Set(ByVal value As Integer)
        _id = value
      End Set
    End Property
    Public Property ParentId As Integer
      Get
        Return _parentId
      End Get
      Set(ByVal value As Integer)
        _parentId = value
      End Set
    End Property
    Public Property ParentType As NodeType
      Get
        Return _parentType
      End Get
      Set(ByVal value As NodeType)
        _parentType = value
      End Set
    End Property
    Public Property FileId As Integer
      Get
        Return _fileId
      End Get
      Set(ByVal value As Integer)
        _fileId = value
      End Set
    End Property
    Public Property Year As Integer
      Get
        Return _year
      End Get
      Set(ByVal value As Integer)
        _year = value
      End Set
    End Property

    Public Property Sequence As Integer
      Get
        Return _sequence
      End Get
      Set(ByVal value As Integer)
        _sequence = value
      End Set
    End Property

    Public Property Title As String
      Get
        Return _title
      End Get
      Set(ByVal value As String)
        _title = value
      End Set
    End Property

    Public Property DocumentTypeId As Integer
      Get
        Return _documentTypeId
      End Get
      Set(ByVal value As Integer)
        _documentTypeId = value
      End Set
    End Property

    Public Property Guid As String
      Get
        Return _guid
      End Get
      Set(ByVal value As String)
        _guid = value
      End Set
    End Property

    Public Property CheckOutPath As String
      Get
        Return _checkOutPath
      End Get
      Set(ByVal value As String)
        _checkOutPath = value
      End Set
    End Property

    Public Property CheckOutToId As Integer
      Get
        Return _checkOutToId
      End Get
      Set(ByVal value As Integer)
        _checkOutToId = value
      End Set
    End Property


    ''' <summary>
    ''' Represents the documentstore used to store the current version of the document.
    ''' </summary>
    Public Overridable Property DocumentStoreId As Integer
      Get
        Return _documentStoreId
      End Get
      Set(ByVal value As Integer)
        _documentStoreId = value
      End Set
    End Property

    Public Property Deleted As Boolean
      Get
        Return _deleted
      End Get
      Set(ByVal value As Boolean)
        _deleted = value
      End Set
    End Property

    Public Property Name As String
      Get
        Return _name
      End Get
      Set(ByVal value As String)
        _name = value
      End Set
    End Property

    Public Property NearestOUName As String
      Get
        Return _nearestOUName
      End Get
      Set(ByVal value As String)
        _nearestOUName = value
      End Set
    End Property

    Public Property Extension As String
      Get
        Return _extension
      End Get
      Set(ByVal value As String)
        _extension = value
      End Set
    End Property

    Public ReadOnly Property Image As GartaNia.Fundamentals.Enums.Images
      Get
        ' The extension is lower-cased before the lookup, so Extension must not be Nothing here;
        ' ToLower on Nothing throws NullReferenceException.
        Return Model.DocumentExtension.GetImage(Extension.ToLower, False, False, False)
      End Get
    End Property

    Public ReadOnly Property SupportMerge As Boolean
      Get
        ' Compares the lower-cased extension including its leading dot, so ".DOCX" gives True but
        ' "docx" without the dot gives False; these nine extensions are exactly the ones MergeType
        ' maps to something other than Unknown.
        Select Case Extension.ToLower
          Case ".doc", ".docx", ".docm", ".xls", ".xlsx", ".xlsm", ".ppt", ".pptx", ".pptm"
            Return True
          Case Else
            Return False
        End Select
      End Get
    End Property

    Public ReadOnly Property MergeType As MergeType
      Get
        ' The binary formats .doc, .xls and .ppt give Office2003, their six x and m variants give
        ' Office2007, and anything else, an empty extension included, gives Unknown.
        Select Case Extension.ToLower
          Case ".doc", ".xls", ".ppt"
            Return GartaNia.Fundamentals.Enums.MergeType.Office2003
          Case ".docx", ".docm", ".xlsx", ".xlsm", ".pptx", ".pptm"
            Return GartaNia.Fundamentals.Enums.MergeType.Office2007
          Case Else
            Return GartaNia.Fundamentals.Enums.MergeType.Unknown
        End Select
      End Get
    End Property

    Public Property CustomData As String Implements ICustomData.CustomData
      Get
        Return _customData
      End Get
      Set(ByVal value As String)
        _customData = value
      End Set
    End Property

    Public Property IsLockedBy As Integer
      Get
        Return _isLockedBy
      End Get
      Set(ByVal value As Integer)
        _isLockedBy = value
      End Set
    End Property


    ''' <summary>
    ''' The primary key is the Id field; _Id and _id name one field because VB ignores case.
    ''' </summary>
    Public Function GetPrimaryKey() As Integer Implements IEditableObject.GetPrimaryKey
      Return _Id
    End Function
    ''' <summary>
    ''' An Id of 0 marks a row not yet stored; any other value, negative included, counts as
    ''' created.
    ''' </summary>
    Public Function ObjectIsCreated() As Boolean Implements IEditableObject.ObjectIsCreated
      Return _Id <> 0
    End Function

    Public Property DocumentNumber As String
      Get
        ' Drops the first two characters of Year and appends the sequence: Year 1234 with Sequence
        ' 7 gives "34-7". A two-character Year leaves nothing before the dash, and a one-character
        ' Year such as 0 makes Substring throw ArgumentOutOfRangeException. The setter discards
        ' its value.
        Return Year.ToString.Substring(2) & "-" & Sequence.ToString
      End Get
      Set(value As String)
      End Set
    End Property

    Public Property Summary As String
      Get
        Return _Summary
      End Get
      Set(value As String)
        _Summary = value
      End Set
    End Property

    Public Property Link As String
      Get
        Return _Link
      End Get
      Set(value As String)
        _Link = value
      End Set
    End Property

    Public Property LinkType As Enums.LinkType
      Get
        Return _LinkType
      End Get
      Set(value As Enums.LinkType)
        _LinkType = value
      End Set
    End Property

    Public Const DescriptionMaxLength As Integer = 300
    Private _Description As String
    Public Property Description As String
      Get
        Return _Description
      End Get
      Set(value As String)
        _Description = value
      End Set
    End Property

#Region "ICustomData"
    Public Sub CustomDataObjectSave() Implements ICustomData.CustomDataObjectSave
      Throw New NotImplementedException("CustomDataObjectSave")
    End Sub

    Public Sub CustomDataObjectSaveByUserId(userId As Integer) Implements ICustomData.CustomDataObjectSaveByUserId
      Throw New NotImplementedException("CustomDataObjectSaveByUserId")
    End Sub
#End Region

#End Region
    Private _DefaultNameFormat As String = String.Empty
    Public Property DefaultNameFormat As String
      Get
        Return _DefaultNameFormat
      End Get
      Set(value As String)
        _DefaultNameFormat = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Binding list of Document rows; the element constructor fills it through FromXml right after
  ''' the base constructor has run.
  ''' </summary>
  Public Class DocumentList
    Inherits Objects.BindingListBase(Of GartaNia.Fundamentals.Objects.Document)

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
      MyClass.New()
      FromXml(currentElement)
    End Sub
  End Class

End Namespace
