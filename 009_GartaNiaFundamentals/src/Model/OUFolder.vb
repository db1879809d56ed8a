' Models an organisational-unit folder: a tree node whose parent is an OU or another folder, with
' audit stamps, display settings and permission links. Loading, saving, moving, deleting and
' searching go through Provider.OUFolder, the instance methods using the folder's own Provider and
' the shared ones a Provider argument, usually after checks on ids and node types. Save writes the
' returned id back, which flips IsNewObject and ObjectIsCreated once the folder exists. ToXml and
' FromXml map the fields to and from attributes of an element named after the class.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports System.Xml

Namespace Model
Public Class OUFolder
    Inherits GartaNiaObject
    Implements IEditableObject
    Implements IObjectWithPermissions

#Region " INTERFACE IGartaNiaObject "

    Public Property Created As Date
    ''' <summary>
    ''' Converts on every access instead of storing a second value. A read turns Created into local
    ''' time, and a write turns the value into UTC, so 14:00 local at UTC+2 is stored as 12:00. A
    ''' value whose Kind is already Utc is stored unchanged, and an Unspecified one is treated as
    ''' local.
    ''' </summary>
    Public Property Created_LocalTime As Date
        Get
            Return Me.Created.ToLocalTime
        End Get
        Set(ByVal value As Date)
            Me.Created = value.ToUniversalTime
        End Set
    End Property
    Public Property CreatedBy As Integer
    ''' <summary>
    ''' This limit, like NameMaxLength and DescriptionMaxLength, is published for callers only; the
    ''' properties themselves accept text of any length.
    ''' </summary>
    Public Const CreatedBy_NameMaxLength As Integer = 50
    Public Property CreatedBy_Name As String
    Public Property CreatedBy_DisplayName As String
    Public Property Guid As String

#End Region

#Region " INTERFACE IEditableObject "

    Public Property LastEdited As Date
    ''' <summary>
    ''' Same local/UTC conversion as Created_LocalTime, applied to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime As Date
        Get
            Return Me.LastEdited.ToLocalTime
        End Get
        Set(ByVal value As Date)
            Me.LastEdited = value.ToUniversalTime
        End Set
    End Property
    Public Property LastEditedBy As Integer
    Public Const LastEditedBy_NameMaxLength As Integer = 50
    Public Property LastEditedBy_Name As String
    Public Property LastEditedBy_DisplayName As String
#End Region

    '	Object fields
    Public Property OUFolderId As Integer
    Public Const NameMaxLength As Integer = 255
    Public Property Name As String
    Public Property OUId As Integer
    Public Property ParentId As Integer
    Public Property ParentType As Enums.NodeType
    Public Property Sort As Integer
    Public Const DescriptionMaxLength As Integer = 255
    Public Property Description As String
    Public Property Path As String
    Private _PathToNode As GartaNiaObjectList(Of PathElement)
    ''' <summary>
    ''' Lazily loaded: the first read asks Provider.PathElement.GetPath for this folder's id and
    ''' caches the result, falling back to an empty list when that returns Nothing, so the getter
    ''' never yields Nothing. Setting Nothing clears the cache and forces a fresh lookup on the next
    ''' read; Move does not clear the cached path.
    ''' </summary>
    Public Property PathToNode As GartaNiaObjectList(Of PathElement)
        Get
            If _PathToNode Is Nothing Then
                _PathToNode = Provider.PathElement.GetPath(Enums.NodeType.OUFolder, Me.OUFolderId)
                If _PathToNode Is Nothing Then
                    _PathToNode = New GartaNiaObjectList(Of PathElement)
                End If
            End If
            Return _PathToNode
        End Get
        Set(ByVal value As GartaNiaObjectList(Of PathElement))
            Me._PathToNode = value
        End Set
    End Property

    ''' <summary>
    ''' Raw XML form of the font. TreeNodeFont reads and writes through this property's backing
    ''' field, and ToXml/FromXml persist only this string.
    ''' </summary>
    Public Property TreeNodeFontString As String

    ''' <summary>
    ''' Builds a new TreeNodeFont on every read: a default one when the string is empty, otherwise
    ''' one parsed from the XML. Changes to the returned object are lost unless it is assigned back,
    ''' which reserialises it into TreeNodeFontString. Assigning Nothing throws, because ToXmlString
    ''' is called on the value.
    ''' </summary>
    Public Property TreeNodeFont As TreeNodeFont
        Get
            If String.IsNullOrEmpty(Me._TreeNodeFontString) Then
                Return New TreeNodeFont(Me.Provider)
            End If
            Return TreeNodeFont.FromXmlString(Me.Provider, Me._TreeNodeFontString)
        End Get
        Set(ByVal value As TreeNodeFont)
            Me._TreeNodeFontString = (value.ToXmlString)
        End Set
    End Property

    Public Property ColumnView As Integer
    Public Property HasNotes As Boolean

    ''' <summary>
    ''' Throws on a Nothing provider; otherwise forwards the id and action unchanged, with no range
    ''' check on OUFolderId.
    ''' </summary>
    Public Shared Function CreateLinkToDNO(provider As Provider, OUFolderId As Integer, action As TypeDNOShortcutAction) As String
        If provider Is Nothing Then
            Throw New ArgumentNullException(NameOf(provider))
        End If

        Return provider.OUFolder.CreateLinkToDNO(OUFolderId, action)
    End Function

    ''' <summary>
    ''' Delegates to OrganizationalUnit.CheckName with its node-type argument fixed to the value 4
    ''' and empty strings for two further arguments. candidateName is ByRef in both methods, so
    ''' whatever the inner call writes reaches this method's caller.
    ''' </summary>
    Public Shared Function CheckName(provider As Provider, ouFolderId As Integer, parentId As Integer, parentType As NodeType, name As String, copyPrompt As String, ByRef candidateName As String) As Boolean
        Return OrganizationalUnit.CheckName(provider, ouFolderId, parentId, CType(4, NodeType), parentType, name, String.Empty, copyPrompt, candidateName, "")
    End Function

    ''' <summary>
    ''' Uses the folder's own Provider and OUFolderId without checking the id, unlike Move.
    ''' </summary>
    Public Sub Delete()
        Provider.OUFolder.Delete(Me.OUFolderId)
    End Sub

    ''' <summary>
    ''' Checks run in order: destination id, destination type, then the folder's own id, so a new
    ''' folder given a bad destination reports the destination error first. Only an OU or an
    ''' OUFolder can receive a folder, and logEntryData is passed through to the provider.
    ''' </summary>
    Public Sub Move(ByVal moveToId As Integer, ByVal moveToNodeType As Enums.NodeType, Optional ByVal logEntryData As String = "")
        If moveToId <= 0 Then
            Throw New ArgumentOutOfRangeException("moveToId", "Parameter must be greater than zero")
        End If
        If moveToNodeType <> NodeType.OU AndAlso moveToNodeType <> NodeType.OUFolder Then
            Throw New ArgumentOutOfRangeException("moveToNodeType",
                                        String.Format("Parameter must be OU or OUFolder, it was called with NodeType {0}", moveToNodeType))
        End If
        If Me.OUFolderId <= 0 Then
            Throw New ArgumentOutOfRangeException("Me.ObjectData.Id", "Move was executed on a OUFolder object with no Id set")
        End If

        Provider.OUFolder.Move(Me.OUFolderId, moveToId, moveToNodeType, logEntryData)
    End Sub

#Region " INTERFACE IGartaNiaObject "

    ''' <summary>
    ''' Empty override: nothing is refreshed from storage, so fresh data has to come from LoadById.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

#Region " INTERFACE IEditableObject "

    ''' <summary>
    ''' Writing the returned id into OUFolderId turns a new object (id 0) into a created one, so
    ''' IsNewObject and ObjectIsCreated reflect the save.
    ''' </summary>
    Public Overloads Function Save(Optional ByVal callerSource As CallerSource = CallerSource.General) As Integer
        Me.OUFolderId = Me.Provider.OUFolder.Save(Me, callerSource)
        Return Me.OUFolderId
    End Function

#End Region

    ''' <summary>
    ''' Same id write-back as Save, but through the provider's import save.
    ''' </summary>
    Public Function SaveImport() As Integer
        Me.OUFolderId = Me.Provider.OUFolder.SaveImport(Me)
        Return Me.OUFolderId
    End Function

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly gets new instances through Create
    ''' or FromXml.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.new(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As OUFolder
        Return New OUFolder(provider)
    End Function

    ''' <summary>
    ''' Rejects a Nothing provider and any id of 0 or below before the lookup; logAction defaults to
    ''' False. The result is whatever the provider returns.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal ouFolderId As Integer, Optional ByVal logAction As Boolean = False) As OUFolder
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
        If ouFolderId <= 0 Then
            Throw New ArgumentOutOfRangeException("ouFolderId",
                                                  ouFolderId,
                                                  "The parameter has the value of 0 or below")
        End If

        Return provider.OUFolder.LoadById(ouFolderId, logAction)
    End Function

    ''' <summary>
    ''' Only the provider is checked; searchString is forwarded as given, even when it is Nothing or
    ''' empty.
    ''' </summary>
    Public Shared Function SearchByTitle(ByVal provider As Provider, ByVal searchString As String) As GartaNiaObjectList(Of OUFolder)
        If provider Is Nothing Then
            Throw New ArgumentNullException(NameOf(provider))
        End If

        Return provider.OUFolder.SearchByTitle(searchString)
    End Function

    Public Shared Function InUse(ByVal provider As Provider, ByVal id As Integer) As Boolean

        If provider Is Nothing Then
            Throw New ArgumentNullException(NameOf(provider))
        End If

        Return provider.OUFolder.InUse(id)

    End Function

    ''' <summary>
    ''' Shared form of Delete for callers that hold only an id; the id is not range-checked.
    ''' </summary>
    Public Shared Sub Delete(ByVal provider As Provider, ByVal ouFolderId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        provider.OUFolder.Delete(ouFolderId)
    End Sub

    ''' <summary>
    ''' Applies the instance Move's destination checks plus a check on ouFolderId, and sends an
    ''' empty log entry.
    ''' </summary>
    Public Shared Sub Move(ByVal provider As Provider, ByVal ouFolderId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As Enums.NodeType)
        If provider Is Nothing Then
            Throw New ArgumentNullException(NameOf(provider))
        End If

        If ouFolderId <= 0 Then
            Throw New ArgumentOutOfRangeException("ouFolderId", "Parameter must be greater than zero")
        End If
        If moveToId <= 0 Then
            Throw New ArgumentOutOfRangeException("moveToId", "Parameter must be greater than zero")
        End If
        If moveToNodeType <> NodeType.OU AndAlso moveToNodeType <> NodeType.OUFolder Then
            Throw New ArgumentOutOfRangeException("moveToNodeType",
                                    String.Format("Parameter must be OU or OUFolder, it was called with NodeType {0}", moveToNodeType))
        End If

        provider.OUFolder.Move(ouFolderId, moveToId, moveToNodeType, "")
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Only exactly 0 counts as new. ObjectIsCreated uses the inverse test, so a negative id counts
    ''' as created.
    ''' </summary>
    Public Overrides ReadOnly Property IsNewObject As Boolean
        Get
            Return Me.OUFolderId = 0
        End Get
    End Property

    ''' <summary>
    ''' These permission fields and ApplicationName are not written by ToXml or read by FromXml, so
    ''' an XML round trip loses them.
    ''' </summary>
    Public Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId
    Public Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId
    Public Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected

    Public Property ApplicationName As String

    ''' <summary>
    ''' Writes the backing fields directly. Created and LastEdited go out as stored (UTC), not in
    ''' local time, and ParentType is written as its integer value. The attribute names must match
    ''' those FromXml reads.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement = MyBase.ToXml(parentElement)
        SetAttribute(currentElement, "id", Me._OUFolderId)
        SetAttribute(currentElement, "ouId", Me._OUId)
        SetAttribute(currentElement, "name", Me._Name)
        SetAttribute(currentElement, "description", Me._Description)
        SetAttribute(currentElement, "sort", Me._Sort)
        SetAttribute(currentElement, "guid", Me._Guid)
        SetAttribute(currentElement, "created", Me._Created)
        SetAttribute(currentElement, "createdBy", Me._CreatedBy)
        SetAttribute(currentElement, "createdByName", Me._CreatedBy_Name)
        SetAttribute(currentElement, "createdByDisplayName", Me._CreatedBy_DisplayName)
        SetAttribute(currentElement, "lastEdited", Me._LastEdited)
        SetAttribute(currentElement, "lastEditedBy", Me._LastEditedBy)
        SetAttribute(currentElement, "lastEditedByName", Me._LastEditedBy_Name)
        SetAttribute(currentElement, "lastEditedByDisplayName", Me._LastEditedBy_DisplayName)
        SetAttribute(currentElement, "parentId", Me._ParentId)
        SetAttribute(currentElement, "parentType", CType(Me._ParentType, Integer))
        SetAttribute(currentElement, "path", Me._Path)
        SetAttribute(currentElement, "columnView", Me._ColumnView)
        SetAttribute(currentElement, "treeNodeFontString", Me.TreeNodeFontString)
        SetAttribute(currentElement, "hasNotes", Me.HasNotes)
        Return currentElement
    End Function

    ''' <summary>
    ''' Refuses any element not named OUFolder. Path, columnView, treeNodeFontString and hasNotes
    ''' are read only when present, so an element without them still loads, with those properties
    ''' left at their defaults.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement) As OUFolder
        If currentElement.Name <> GetType(OUFolder).Name Then
            Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(OUFolder).Name}. Was {currentElement.Name}.")
        End If

        Dim objectData As New OUFolder(provider)
        With objectData
            .OUFolderId = SerializableObject.GetInteger(currentElement, "id")
            .OUId = SerializableObject.GetInteger(currentElement, "ouId")
            .Name = SerializableObject.GetString(currentElement, "name")
            .Description = SerializableObject.GetString(currentElement, "description")
            .Sort = SerializableObject.GetInteger(currentElement, "sort")
            .Guid = SerializableObject.GetString(currentElement, "guid")
            .Created = SerializableObject.GetDate(currentElement, "created")
            .CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
            .CreatedBy_Name = SerializableObject.GetString(currentElement, "createdByName")
            .CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "createdByDisplayName")
            .LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
            .LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")
            .LastEditedBy_Name = SerializableObject.GetString(currentElement, "lastEditedByName")
            .LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "lastEditedByDisplayName")
            .ParentId = SerializableObject.GetInteger(currentElement, "parentId")
            .ParentType = CType(SerializableObject.GetInteger(currentElement, "parentType"), Enums.NodeType)
            If currentElement.Attributes("path") IsNot Nothing Then .Path = SerializableObject.GetString(currentElement, "path")
            If currentElement.Attributes("columnView") IsNot Nothing Then .ColumnView = SerializableObject.GetInteger(currentElement, "columnView")
            If currentElement.Attributes("treeNodeFontString") IsNot Nothing Then .TreeNodeFontString = SerializableObject.GetString(currentElement, "treeNodeFontString")
            If currentElement.Attributes("hasNotes") IsNot Nothing Then .HasNotes = SerializableObject.GetBoolean(currentElement, "hasNotes")
        End With

        Return objectData
    End Function

    Public Function GetPrimaryKey() As Integer Implements IEditableObject.GetPrimaryKey
        Return Me._OUFolderId
    End Function

    Public Function ObjectIsCreated() As Boolean Implements IEditableObject.ObjectIsCreated
        Return Me._OUFolderId <> 0
    End Function

#End Region

End Class
End Namespace
