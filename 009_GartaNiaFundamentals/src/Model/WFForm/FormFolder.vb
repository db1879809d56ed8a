' Represents one folder node in a tree: its own id, name, description, parent link (an id plus a
' NodeType), audit stamps, organizational unit and file references. Persistence, moving, deleting
' and in-use checks all go through provider.FormFolder, and both the instance and shared methods
' hand their ids to it. Create gives an unsaved object whose FormFolderId is 0. Save stores the
' object and writes the returned id back, which is what makes IsNewObject and ObjectIsCreated
' change. ToXml and FromXml use the same seventeen attribute names, so a field added to one must
' be added to the other with the same spelling.
Imports GartaNia.Fundamentals.Enums

Namespace Model.WFForm

  Public Class FormFolder
    Inherits GartaNiaObject
    Implements Interfaces.Designer.IEditableObject

    ''' <summary>
    ''' The value 0 marks an unsaved folder: IsNewObject, ObjectIsCreated, LoadById and InUse all
    ''' test for it.
    ''' </summary>
    Private _FormFolderId As Integer
    Public Property FormFolderId() As Integer
      Get
        Return _FormFolderId
      End Get
      Set(ByVal Value As Integer)
        _FormFolderId = Value
      End Set
    End Property

    ''' <summary>
    ''' This limit is only published as a constant; the Name setter stores a string of any length.
    ''' </summary>
    Public Const NameMaxLength As Integer = 255
    Private _Name As String
    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Public Const DescriptionMaxLength As Integer = 255
    Private _Description As String
    Public Property Description() As String
      Get
        Return _Description
      End Get
      Set(ByVal value As String)
        _Description = value
      End Set
    End Property

    ''' <summary>
    ''' A parent is identified by ParentId together with ParentType, so the same id can name
    ''' different nodes under different types.
    ''' </summary>
    Private _ParentId As Integer
    Public Property ParentId() As Integer
      Get
        Return _ParentId
      End Get
      Set(ByVal Value As Integer)
        _ParentId = Value
      End Set
    End Property

    Private _ParentType As NodeType
    Public Property ParentType() As NodeType
      Get
        Return _ParentType
      End Get
      Set(ByVal Value As NodeType)
        _ParentType = Value
      End Set
    End Property

    Private _Created As DateTime
    Public Property Created() As DateTime
      Get
        Return _Created
      End Get
      Set(ByVal Value As DateTime)
        _Created = Value
      End Set
    End Property
    ''' <summary>
    ''' The getter converts the stored Created value with ToLocalTime and the setter stores
    ''' value.ToUniversalTime. For example, at UTC+2 a local 10:00 is stored as 08:00 and read back
    ''' as 10:00. A value of Unspecified kind is treated as UTC by ToLocalTime and as local by
    ''' ToUniversalTime.
    ''' </summary>
    Public Property Created_LocalTime() As DateTime
      Get
        Return Created.ToLocalTime
      End Get
      Set(ByVal value As DateTime)
        Created = value.ToUniversalTime
      End Set
    End Property

    Private _CreatedBy As Integer
    Public Property CreatedBy() As Integer
      Get
        Return _CreatedBy
      End Get
      Set(ByVal Value As Integer)
        _CreatedBy = Value
      End Set
    End Property

    Private _CreatedBy_Name As String
    Public Property CreatedBy_Name() As String
      Get
        Return _CreatedBy_Name
      End Get
      Set(ByVal Value As String)
        _CreatedBy_Name = Value
      End Set
    End Property

    Private _CreatedBy_DisplayName As String
    Public Property CreatedBy_DisplayName() As String
      Get
        Return _CreatedBy_DisplayName
      End Get
      Set(ByVal Value As String)
        _CreatedBy_DisplayName = Value
      End Set
    End Property

    Private _LastEdited As DateTime
    Public Property LastEdited() As DateTime
      Get
        Return _LastEdited
      End Get
      Set(ByVal Value As DateTime)
        _LastEdited = Value
      End Set
    End Property
    ''' <summary>
    ''' Same conversion pair as Created_LocalTime, applied to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime() As DateTime
      Get
        Return LastEdited.ToLocalTime
      End Get
      Set(ByVal value As DateTime)
        LastEdited = value.ToUniversalTime
      End Set
    End Property

    Private _LastEditedBy As Integer
    Public Property LastEditedBy() As Integer
      Get
        Return _LastEditedBy
      End Get
      Set(ByVal Value As Integer)
        _LastEditedBy = Value
      End Set
    End Property

    Private _LastEditedBy_Name As String
    Public Property LastEditedBy_Name() As String
      Get
        Return _LastEditedBy_Name
      End Get
      Set(ByVal Value As String)
        _LastEditedBy_Name = Value
      End Set
    End Property

    Private _LastEditedBy_DisplayName As String
    Public Property LastEditedBy_DisplayName() As String
      Get
        Return _LastEditedBy_DisplayName
      End Get
      Set(ByVal Value As String)
        _LastEditedBy_DisplayName = Value
      End Set
    End Property


    Private _OUId As Integer
    Public Property OUId() As Integer
      Get
        Return _OUId
      End Get
      Set(ByVal Value As Integer)
        _OUId = Value
      End Set
    End Property

    Private _FileId As Integer
    Public Property FileId() As Integer
      Get
        Return (_FileId)
      End Get
      Set(ByVal value As Integer)
        _FileId = value
      End Set
    End Property

    Private _FileStatusId As Integer
    Public Property FileStatusId() As Integer
      Get
        Return _FileStatusId
      End Get
      Set(ByVal Value As Integer)
        _FileStatusId = Value
      End Set
    End Property


    Private _FileStatus As FileStatus
    Public ReadOnly Property FileStatus() As FileStatus
      Get
        ' The status is loaded on the first read only when FileStatusId is positive; with an id of
        ' 0 this returns Nothing and nothing is cached.
        If _FileStatus Is Nothing AndAlso Me.FileStatusId > 0 Then
          _FileStatus = FileStatus.LoadById(Me.Provider, Me.FileStatusId)
        End If
        Return _FileStatus
      End Get
    End Property

    ''' <summary>
    ''' Neither ToXml nor FromXml carries this flag, so it is lost in an XML round trip.
    ''' </summary>
    Private _ParentFileIsLocked As Boolean
    Public Property ParentFileIsLocked() As Boolean
      Get
        Return _ParentFileIsLocked
      End Get
      Set(value As Boolean)
        _ParentFileIsLocked = value
      End Set
    End Property

    ''' <summary>
    ''' This string is the stored form of TreeNodeFont, and it is the form that ToXml writes.
    ''' </summary>
    Private _TreeNodeFontString As String
    Public Property TreeNodeFontString() As String
      Get
        Return _TreeNodeFontString
      End Get
      Set(ByVal value As String)
        _TreeNodeFontString = value
      End Set
    End Property

    Public Property TreeNodeFont() As TreeNodeFont
      Get
        ' Each read builds a new TreeNodeFont, with defaults when no string is stored. Changes
        ' made to the returned object are kept only if it is assigned back through the setter.
        If String.IsNullOrEmpty(_TreeNodeFontString) Then
          Return New TreeNodeFont(Provider)
        Else
          Return TreeNodeFont.FromXmlString(Provider, _TreeNodeFontString)
        End If
      End Get
      Set(ByVal Value As TreeNodeFont)
        ' Assigning Nothing throws, because ToXmlString is called on the value.
        _TreeNodeFontString = Value.ToXmlString
      End Set
    End Property

    ''' <summary>
    ''' Code outside the assembly obtains instances through Create or FromXml, since this
    ''' constructor is Friend.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub


    Public Overrides ReadOnly Property IsNewObject As Boolean
      Get
        Return Me.FormFolderId = 0
      End Get
    End Property

    Public Shared Function Create(provider As Provider) As FormFolder
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim obj As New FormFolder(provider)
      Return obj
    End Function

    Public Shared Function LoadById(provider As Provider, formFolderId As Integer) As FormFolder
      ' Id 0 is tested before the provider check, so LoadById(Nothing, 0) returns Nothing instead
      ' of throwing.
      If formFolderId = 0 Then
        Return Nothing
      End If
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' Because 0 has already returned, only negative ids reach this throw. For example, -3 raises
      ' ArgumentOutOfRangeException.
      If formFolderId <= 0 Then
        Throw New ArgumentOutOfRangeException("formFolderId", formFolderId, "The parameter has the value of 0 or below")
      End If
      Return DirectCast(provider.FormFolder.LoadById(formFolderId), FormFolder)
    End Function

#Region "Serializable"
    ''' <summary>
    ''' The base class creates the element. Each field is then written as an attribute, with
    ''' ParentType stored as its integer value.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim Element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(Element, "formFolderId", FormFolderId)
      SetAttribute(Element, "name", _Name)
      SetAttribute(Element, "description", _Description)
      SetAttribute(Element, "created", _Created)
      SetAttribute(Element, "createdBy", _CreatedBy)
      SetAttribute(Element, "createdByName", _CreatedBy_Name)
      SetAttribute(Element, "createdByDisplayName", _CreatedBy_DisplayName)
      SetAttribute(Element, "lastEdited", _LastEdited)
      SetAttribute(Element, "lastEditedBy", _LastEditedBy)
      SetAttribute(Element, "lastEditedByName", _LastEditedBy_Name)
      ' This attribute name starts with a capital letter, unlike the others. FromXml reads the
      ' same spelling, so the two must be changed together.
      SetAttribute(Element, "LastEditedByDisplayName", _LastEditedBy_DisplayName)
      SetAttribute(Element, "parentId", _ParentId)
      SetAttribute(Element, "parentType", CInt(_ParentType))
      SetAttribute(Element, "ouid", _OUId)
      SetAttribute(Element, "fileId", _FileId)
      SetAttribute(Element, "fileStatusId", _FileStatusId)
      SetAttribute(Element, "treeNodeFontString", TreeNodeFontString)

      Return Element
    End Function

    Public Shared Function FromXml(provider As Provider, ByVal currentElement As System.Xml.XmlElement) As FormFolder
      ' The element name must equal the type name "FormFolder"; any other tag raises
      ' ArgumentException before any field is read.
      If currentElement.Name <> GetType(FormFolder).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FormFolder).Name, currentElement.Name))
      End If

      Dim obj As New FormFolder(provider)
      obj.FormFolderId = GetInteger(currentElement, "formFolderId")
      obj.Name = GetString(currentElement, "name")
      obj.Description = GetString(currentElement, "description")
      obj.Created = GetDate(currentElement, "created")
      obj.CreatedBy = GetInteger(currentElement, "createdBy")
      obj.CreatedBy_Name = GetString(currentElement, "createdByName")
      obj.CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")
      obj.LastEdited = GetDate(currentElement, "lastEdited")
      obj.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
      obj.LastEditedBy_Name = GetString(currentElement, "lastEditedByName")
      obj.LastEditedBy_DisplayName = GetString(currentElement, "LastEditedByDisplayName")
      obj.ParentId = GetInteger(currentElement, "parentId")
      ' CType converts any integer into NodeType without checking that it is a defined member.
      obj.ParentType = CType(GetInteger(currentElement, "parentType"), NodeType)
      obj.OUId = GetInteger(currentElement, "ouid")
      obj.FileId = GetInteger(currentElement, "fileId")
      obj.FileStatusId = GetInteger(currentElement, "fileStatusId")
      obj.TreeNodeFontString = GetString(currentElement, "treeNodeFontString")
      Return obj
    End Function

#End Region


    Public Shared Function InUse(provider As Provider, formFolderId As Integer) As Boolean
      ' Uses the same guard order as LoadById: id 0 gives False without touching the provider, and
      ' negative ids throw.
      If formFolderId = 0 Then
        Return False
      End If
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      If formFolderId <= 0 Then
        Throw New ArgumentOutOfRangeException("formFolderId", formFolderId, "The parameter has the value of 0 or below")
      End If

      Return provider.FormFolder.InUse(formFolderId)
    End Function
    ''' <summary>
    ''' Unlike the shared overload, this passes FormFolderId unchecked, including 0 for an unsaved
    ''' folder.
    ''' </summary>
    Public Function InUse() As Boolean
      Return Provider.FormFolder.InUse(FormFolderId)
    End Function

    Public Sub Save()
      ' The id returned by the provider replaces FormFolderId, so a folder created with id 0
      ' counts as existing after a save that returns a nonzero id.
      FormFolderId = Provider.FormFolder.Save(Me)
    End Sub

    Public Sub Move(moveToId As Integer, moveToNodeType As NodeType)
      ' The provider takes the target id and node type first and the folder's own id last.
      Provider.FormFolder.Move(moveToId, moveToNodeType, FormFolderId)
    End Sub

    Public Shared Sub Move(provider As Provider, formFolderId As Integer, moveToId As Integer, moveToNodeType As NodeType)
      provider.FormFolder.Move(moveToId, moveToNodeType, formFolderId)
    End Sub

    Public Shared Sub Delete(provider As Provider, formFolderId As Integer)
      provider.FormFolder.Delete(formFolderId)
    End Sub

    Public Sub Delete()
      Provider.FormFolder.Delete(FormFolderId)
    End Sub

    Public Shared Function CheckName(provider As Provider, formFolderId As Integer, parentId As Integer, parentType As NodeType, name As String, copyPrompt As String, ByRef candidateName As String) As Boolean
      ' Passes NodeType.FormFolder as the kind of node being named, passes through the caller's
      ' parent type and copyPrompt, and returns the result and candidateName from
      ' OrganizationalUnit.CheckName.
      Return OrganizationalUnit.CheckName(provider, formFolderId, parentId, NodeType.FormFolder, parentType, name, String.Empty, copyPrompt, candidateName, "")
    End Function

    Public Overloads Overrides Sub Reload()
      'No object to reload
    End Sub
    Public Function GetPrimaryKey() As Integer Implements Interfaces.Designer.IEditableObject.GetPrimaryKey
      Return Me._FormFolderId
    End Function

    ''' <summary>
    ''' This is the inverse of IsNewObject, since both test FormFolderId against 0.
    ''' </summary>
    Public Function ObjectIsCreated() As Boolean Implements Interfaces.Designer.IEditableObject.ObjectIsCreated
      Return (Me._FormFolderId <> 0)
    End Function

  End Class


End Namespace
