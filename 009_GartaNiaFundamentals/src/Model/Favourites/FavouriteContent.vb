' Defines three persisted favourites types: FavouriteContent links a record, identified by
' RecordId plus TableId, to a folder and a user; FavouriteFolder forms a tree through ParentId;
' FavouriteTab holds a named tab with colours, an icon, sharing and edit data. Objects come from
' Create, which rejects a null provider, or from FromXml. All loading, saving, deleting, moving
' and sorting is handed to the matching FavouriteContent, FavouriteFolder or FavouriteTab member
' of Provider. Each ToXml writes attributes under the same names its FromXml reads back, with
' enums stored as integers. Folder id -1 stands for the favourites root, and an id of 0 makes
' LoadById return Nothing.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Favourites

  ''' <summary>
  ''' One favourite entry, placing the record given by the pair RecordId and TableId into folder
  ''' FavouriteFolderId for user UserId. SaveContentItem fills exactly these four values before the
  ''' object goes to the provider.
  ''' </summary>
  Public Class FavouriteContent
    Inherits GartaNiaObject


#Region " Properties "

    ''' <summary>
    ''' Folder id used for entries that sit directly under the favourites root. SaveContentItem
    ''' stores it when the target node is of type FavouritesRoot, and FavouriteFolder.LoadById
    ''' accepts -1 even though it rejects lower values.
    ''' </summary>
    Public Const PARENT_ROOT_FAVOURITE_FOLDERID As Integer = -1
    ''' <summary>
    ''' These sentinel folder ids share the negative range with the root id.
    ''' FavouriteFolder.LoadById throws for both -2 and -4, because it rejects anything at or below
    ''' -2.
    ''' </summary>
    Public Const RemoveFromRootFolderID As Integer = -2
    Public Const RemoveFromOrganizationFolderID As Integer = -4

    ''' <summary>
    ''' Stays at the Integer default of 0 for objects from Create until Save writes back the id that
    ''' the provider returns.
    ''' </summary>
    Private _FavouriteContentId As Integer
    Private _FavouriteFolderId As Integer
    Private _UserId As Integer
#End Region
    Private _RecordId As Integer
    Private _TableId As TableId
#Region " Shared methods "
    ''' <summary>
    ''' Backing cache for AllowedTableIds. It is Nothing until the property is first read, and is
    ''' then shared by all instances.
    ''' </summary>
    Private Shared _AllowedTableIds As List(Of TableId)
#End Region

#Region " Methods "

    ''' <summary>
    ''' The only public way to build an empty instance outside the assembly, because the constructor
    ''' is Friend. A null provider fails here with ArgumentNullException.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As FavouriteContent
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New FavouriteContent(provider)
    End Function

    Public Property FavouriteContentId() As Integer
      Get
        Return _FavouriteContentId
      End Get
      Set(ByVal value As Integer)
        _FavouriteContentId = value
      End Set
    End Property

    Public Property FavouriteFolderId() As Integer
      Get
        Return _FavouriteFolderId
      End Get
      Set(ByVal value As Integer)
        _FavouriteFolderId = value
      End Set
    End Property

    Public Property UserId() As Integer
      Get
        Return _UserId
      End Get
      Set(ByVal value As Integer)
        _UserId = value
      End Set
    End Property

    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property

    Public Property TableId() As TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property

    ''' <summary>
    ''' List of table ids whose records are allowed to be added as favourites.
    ''' </summary>
    Public Shared ReadOnly Property AllowedTableIds() As List(Of TableId)
      Get
        ' The list is built lazily on the first read and the same instance is returned afterwards.
        ' A caller that adds to or removes from the returned list changes it for every later
        ' caller.
        If _AllowedTableIds Is Nothing Then
          _AllowedTableIds = New List(Of TableId) From {
          TableId.eDocument,
          TableId.Edoc,
          TableId.JournalNote,
          TableId.Task,
          TableId.ContactPerson,
          TableId.Case,
          TableId.Time,
          TableId.FileData
        }
        End If
        Return _AllowedTableIds
      End Get
    End Property


    ''' <summary>
    ''' Deliberately a no-op. Calling Reload does not refresh the object from the store, so a caller
    ''' must load a new instance to see persisted changes.
    ''' </summary>
    Public Overrides Sub Reload()
      ' Don't do anything
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ' The base class builds the element for this object under parentElement. The attributes
      ' below are then added to that element, and their names must match the ones FromXml reads.
      Dim ownElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(ownElement, "favouriteContentId", FavouriteContentId)
      SetAttribute(ownElement, "favouriteFolderId", FavouriteFolderId)
      SetAttribute(ownElement, "userId", UserId)
      SetAttribute(ownElement, "recordId", RecordId)
      ' TableId is written as its integer value, so FromXml can turn it back with CType.
      ' Renumbering the enum would change how older XML is read.
      SetAttribute(ownElement, "tableId", CInt(TableId))

      Return ownElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As FavouriteContent
      ' Only an element whose name exactly equals the type name "FavouriteContent" is accepted.
      ' Any other tag throws ArgumentException, with both the expected and the actual name in the
      ' message.
      If currentElement.Name <> GetType(FavouriteContent).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FavouriteContent).Name, currentElement.Name))
      End If

      ' This calls the Friend constructor directly, so unlike Create there is no null check on
      ' provider here.
      Dim content As FavouriteContent = New FavouriteContent(provider)
      content.FavouriteContentId = GetInteger(currentElement, "favouriteContentId")
      content.FavouriteFolderId = GetInteger(currentElement, "favouriteFolderId")
      content.UserId = GetInteger(currentElement, "userId")
      content.RecordId = GetInteger(currentElement, "recordId")
      ' CType to an enum does not validate the value. An integer that matches no TableId member is
      ' stored as it is.
      content.TableId = CType(GetInteger(currentElement, "tableId"), TableId)

      Return content
    End Function

    Public Shared Function LoadByFavouriteFolderId(ByVal provider As Provider, ByVal favouriteFolderId As Integer) As GartaNiaObjectList(Of FavouriteContent)
      CheckProvider(provider, "LoadByFavouriteFolderId")

      ' Only positive folder ids are accepted. For example, the root id -1 and 0 both throw
      ' ArgumentOutOfRangeException here, so root-level content cannot be listed through this
      ' method.
      If favouriteFolderId <= 0 Then
        Throw New ArgumentOutOfRangeException("FavouriteFolderId", favouriteFolderId, "The parameter have a value above 0")
      End If

      Return provider.FavouriteContent.LoadByFavouriteFolderId(favouriteFolderId)
    End Function

    Public Function Save() As Integer
      ' The provider's return value replaces the local id. After the first Save, a new object
      ' therefore carries the id that the instance Delete later uses.
      _FavouriteContentId = Provider.FavouriteContent.Save(Me)

      Return FavouriteContentId
    End Function

    Public Sub Delete()
      ' Uses the current FavouriteContentId. On an object that was never saved or loaded, this is
      ' 0.
      Provider.FavouriteContent.Delete(FavouriteContentId)
    End Sub

    Public Shared Sub Delete(ByVal provider As Provider, ByVal favouriteContentId As Integer)
      CheckProvider(provider, "Delete")
      provider.FavouriteContent.Delete(favouriteContentId)
    End Sub

    Public Shared Sub DeleteByFavouriteFolderAndUserId(ByVal provider As Provider, ByVal favouriteFolderId As Integer, ByVal userId As Integer)
      CheckProvider(provider, "DeleteByFavouriteFolderAndUserId")
      provider.FavouriteContent.DeleteByFavouriteFolderAndUserId(favouriteFolderId, userId)
    End Sub

    ''' <summary>
    ''' The tableId parameter here is typed NodeType, not TableId as elsewhere in this class. It is
    ''' passed to the provider unchanged.
    ''' </summary>
    Public Shared Sub DeleteByIdAndParent(ByVal provider As Provider, ByVal recordId As Integer, ByVal favouriteFolderId As Integer, ByVal tableId As NodeType)
      CheckProvider(provider, "DeleteByIdAndParent")
      provider.FavouriteContent.DeleteByIdAndParent(recordId, favouriteFolderId, tableId)
    End Sub
    ''' <summary>
    ''' recordString and the integer tableId go to the provider's DeleteItems as they are. This
    ''' method neither parses nor checks them.
    ''' </summary>
    Public Shared Sub DeleteItem(ByVal provider As Provider, ByVal favouriteFolderId As Integer, ByVal recordString As String, ByVal tableId As Integer)
      CheckProvider(provider, "DeleteByIdAndParent")
      provider.FavouriteContent.DeleteItems(favouriteFolderId, recordString, tableId)
    End Sub
    ''' <summary>
    ''' Convenience overload that reads the target folder's Id and NodeType from the node. A Nothing
    ''' favouriteNode raises NullReferenceException before any provider call.
    ''' </summary>
    Public Shared Function SaveContentItem(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As TableId, ByVal favouriteNode As Nodes.NodeBase) As Integer
      Return SaveContentItem(provider, recordId, tableId, favouriteNode.Id, favouriteNode.NodeType)
    End Function
    Public Shared Function SaveContentItem(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As TableId, ByVal favouriteNodeId As Integer, ByVal favouriteNodeType As NodeType) As Integer
      Dim cItem As FavouriteContent = FavouriteContent.Create(provider)
      ' A FavouritesRoot node maps to folder id -1, whatever its own Id is. For example, a root
      ' node with Id 0 saves under -1, while a folder node with Id 12 saves under 12.
      If Not favouriteNodeType = NodeType.FavouritesRoot Then
        cItem.FavouriteFolderId = favouriteNodeId
      Else
        cItem.FavouriteFolderId = PARENT_ROOT_FAVOURITE_FOLDERID
      End If
      cItem.RecordId = recordId
      cItem.TableId = tableId
      ' The owner is always the provider's current user, never a caller-supplied id.
      cItem.UserId = provider.UserId
      ' Create has already rejected a null provider. The returned value is the id that Save stored
      ' in the new object.
      Return cItem.Save
    End Function
#End Region


#Region " Constructor "
    ''' <summary>
    ''' Friend keeps construction inside the assembly. Outside code must go through Create or the
    ''' static loaders.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region
  
#Region "Private Functions"

    ''' <summary>
    ''' The single-string ArgumentNullException constructor treats its text as ParamName. The method
    ''' name therefore ends up in the parameter name, not in the message.
    ''' </summary>
    Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
      End If
    End Sub
#End Region

  End Class


  ''' <summary>
  ''' A favourites folder owned by UserId, nested under ParentId. The flags HasChildren, IsShared
  ''' and HasChildDocuments are plain stored values filled from XML or by the provider.
  ''' </summary>
  Public Class FavouriteFolder
    Inherits GartaNiaObject


#Region " Properties "

    Private _FavouriteFolderId As Integer
    Private _ParentId As Integer
    Private _UserId As Integer
    Private _UserName As String
    ''' <summary>
    ''' Length limits are declared here for callers. The setters of this class do not apply them.
    ''' </summary>
    Public Const Name_MaxLength As Integer = 100
    Private _Name As String
    ''' <summary>
    ''' This initial value is never read back, because the TableId getter returns FavouritesFolder
    ''' directly.
    ''' </summary>
    Private _TableId As TableId = TableId.FavouritesFolder
    Private _HasChildren As Boolean
    Private _IsShared As Boolean
    ''' <summary>
    ''' Backing field for HasChildDocuments. The property name is the one used in XML.
    ''' </summary>
    Private _HasChildDSocuments As Boolean
    Public Const CreatedBy_DisplayNameMaxLength As Integer = 50
    Private _CreatedBy_DisplayName As String
#End Region


#Region " Shared methods "

    Public Shared Function Create(ByVal provider As Provider) As FavouriteFolder
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New FavouriteFolder(provider)
    End Function


    ''' <summary>
    ''' Loads the FavouriteFolder with the specified favouriteFolderId value.
    ''' </summary>
    ''' <returns>Returns Nothing if no FavouriteFolder with the specified favouriteFolderId value exists.</returns>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal favouriteFolderId As Integer) As FavouriteFolder
      ' The checks run in order. An id of 0 returns Nothing even when provider is Nothing; a null
      ' provider then throws; -1 passes through to the provider; and any id of -2 or less throws.
      If favouriteFolderId = 0 Then Return Nothing
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      If favouriteFolderId <= -2 Then
        Throw New ArgumentOutOfRangeException("FavouriteFolderId", favouriteFolderId, "The parameter have a value above 0")
      End If

      Return provider.FavouriteFolder.LoadById(favouriteFolderId)
    End Function
#End Region

#Region " Methods "

    Public Property FavouriteFolderId() As Integer
      Get
        Return _FavouriteFolderId
      End Get
      Set(ByVal value As Integer)
        _FavouriteFolderId = value
      End Set
    End Property

    Public Property ParentId() As Integer
      Get
        Return _ParentId
      End Get
      Set(ByVal value As Integer)
        _ParentId = value
      End Set
    End Property

    Public Property UserId() As Integer
      Get
        Return _UserId
      End Get
      Set(ByVal value As Integer)
        _UserId = value
      End Set
    End Property

    Public Property UserName() As String
      Get
        Return _UserName
      End Get
      Set(ByVal value As String)
        _UserName = value
      End Set
    End Property

    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    ''' <summary>
    ''' The getter always yields FavouritesFolder, whatever was assigned. The setter only changes
    ''' _TableId, which nothing else in this class reads.
    ''' </summary>
    Public Property TableId() As TableId
      Get
        Return TableId.FavouritesFolder
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property

    Public ReadOnly Property Image() As Images
      Get
        ' GetImage ignores its argument, so every folder reports the same FavouritesFolder image.
        Return GetImage(Me.TableId)
      End Get
    End Property

    Public Property HasChildren() As Boolean
      Get
        Return _HasChildren
      End Get
      Set(ByVal value As Boolean)
        _HasChildren = value
      End Set
    End Property

    Public Property IsShared() As Boolean
      Get
        Return _IsShared
      End Get
      Set(ByVal value As Boolean)
        _IsShared = value
      End Set
    End Property

    Public Property HasChildDocuments() As Boolean
      Get
        Return _HasChildDSocuments
      End Get
      Set(ByVal value As Boolean)
        _HasChildDSocuments = value
      End Set
    End Property
    Public Property CreatedBy_DisplayName() As String
      Get
        Return _CreatedBy_DisplayName
      End Get
      Set(ByVal value As String)
        _CreatedBy_DisplayName = value
      End Set
    End Property

    Public Overrides Sub Reload()
      ' Don't do anything
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim ownElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(ownElement, "favouriteFolderId", FavouriteFolderId)
      SetAttribute(ownElement, "parentId", ParentId)
      SetAttribute(ownElement, "userId", UserId)
      SetAttribute(ownElement, "name", Name)
      SetAttribute(ownElement, "userName", UserName)
      ' Because of the fixed getter, the XML always carries the FavouritesFolder value, whatever
      ' tableId was read in.
      SetAttribute(ownElement, "tableId", CInt(Me.TableId))
      SetAttribute(ownElement, "hasChildren", HasChildren)
      SetAttribute(ownElement, "isShared", IsShared)
      SetAttribute(ownElement, "hasChildDocuments", HasChildDocuments)
      SetAttribute(ownElement, "createdBy_DisplayName", CreatedBy_DisplayName)

      Return ownElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As FavouriteFolder
      If currentElement.Name <> GetType(FavouriteFolder).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FavouriteFolder).Name, currentElement.Name))
      End If

      ' Built without Create, so a null provider is not rejected here.
      Dim folder As FavouriteFolder = New FavouriteFolder(provider)

      folder.FavouriteFolderId = GetInteger(currentElement, "favouriteFolderId")
      folder.Name = GetString(currentElement, "name")
      folder.UserName = GetString(currentElement, "userName")
      folder.ParentId = GetInteger(currentElement, "parentId")
      folder.UserId = GetInteger(currentElement, "userId")
      ' Assigning TableId has no visible effect, since the getter returns a constant. It is kept
      ' so the attribute is still consumed.
      folder.TableId = CType(GetInteger(currentElement, "tableId"), TableId)

      folder.HasChildren = GetBoolean(currentElement, "hasChildren")
      folder.IsShared = GetBoolean(currentElement, "isShared")
      folder.HasChildDocuments = GetBoolean(currentElement, "hasChildDocuments")
      folder.CreatedBy_DisplayName = GetString(currentElement, "createdBy_DisplayName")

      Return folder
    End Function

    ''' <summary>
    ''' loadAll defaults to False and is forwarded unchanged. The meaning of the flag is decided by
    ''' the provider.
    ''' </summary>
    Public Shared Function LoadByParentId(ByVal provider As Provider, ByVal parentId As Integer, ByVal userId As Integer, Optional ByVal loadAll As Boolean = False) As GartaNiaObjectList(Of FavouriteFolder)
      CheckProvider(provider, "LoadByParentId")
      Return provider.FavouriteFolder.LoadByParentId(parentId, userId, loadAll)
    End Function

    Public Function Save() As Integer
      ' As with FavouriteContent, the returned id is kept on the object so that Delete and Move
      ' act on the saved folder.
      _FavouriteFolderId = Provider.FavouriteFolder.Save(Me)
      Return FavouriteFolderId
    End Function

    Public Sub Delete()
      Provider.FavouriteFolder.Delete(FavouriteFolderId)
    End Sub

    Public Shared Sub Delete(ByVal provider As Provider, ByVal favouriteFolderId As Integer)
      CheckProvider(provider, "Delete")
      provider.FavouriteFolder.Delete(favouriteFolderId)
    End Sub

    ''' <summary>
    ''' The Boolean result comes straight from the provider. No local length or null checks are made
    ''' on name.
    ''' </summary>
    Public Shared Function CheckName(ByVal provider As Provider, ByVal favouriteFolderId As Integer, ByVal name As String, ByVal userId As Integer) As Boolean
      CheckProvider(provider, "CheckName")
      Return provider.FavouriteFolder.CheckName(favouriteFolderId, name, userId)
    End Function

    Public Shared Function LoadByUserId(ByVal provider As Provider, ByVal userId As Integer, Optional ByVal showChildrenIndicationForContent As Boolean = False) As GartaNiaObjectList(Of FavouriteFolder)
      CheckProvider(provider, "LoadByParentId")
      Return provider.FavouriteFolder.LoadByUserId(userId, showChildrenIndicationForContent)
    End Function

    ''' <summary>
    ''' Only the provider is told about the move. This object's ParentId is not updated, so a caller
    ''' that keeps the instance sees the old parent until it reloads.
    ''' </summary>
    Public Sub Move(ByVal newParentId As Integer)
      Provider.FavouriteFolder.Move(FavouriteFolderId, newParentId)
    End Sub

    Public Shared Sub Move(ByVal provider As Provider, ByVal favouriteFolderId As Integer, ByVal newParentId As Integer)
      CheckProvider(provider, "Move")
      provider.FavouriteFolder.Move(favouriteFolderId, newParentId)
    End Sub

    ''' <summary>
    ''' Returns the folder image for any tableId value.
    ''' </summary>
    Public Shared Function GetImage(ByVal tableId As TableId) As Images
      Return Fundamentals.Enums.Images.FavouritesFolder
    End Function

#End Region


#Region " Constructor "
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region
    
#Region "Private Functions"

    ''' <summary>
    ''' Same check as in FavouriteContent: the text passed ends up in ParamName, not in the message.
    ''' </summary>
    Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
      End If
    End Sub
#End Region

  End Class


#Region "Favourite Tab"

  ''' <summary>
  ''' A favourites tab tied to a record by RecordId and TableId. It carries display colours, an
  ''' optional icon, sort position, sharing and edit rights, and audit fields. Colours travel as
  ''' text in "A|R|G|B" form through Colour and FontColour.
  ''' </summary>
  Public Class FavouriteTab
    Inherits GartaNiaObject


#Region " Properties "

    Private _FavouriteTabId As Integer
    Public Const Name_MaxLength As Integer = 255
    Private _Name As String
    Private _RecordId As Integer
    Private _TableId As TableId
    Private _UserId As Integer
    Private _SortOrder As Integer
    Private _TabType As TabType
    ''' <summary>
    ''' This default matches EmptyColor. A tab that was never given a colour therefore looks the
    ''' same as one whose colour text was empty or too short.
    ''' </summary>
    Private _StyleColor As System.Drawing.Color = System.Drawing.Color.Azure
    ''' <summary>
    ''' This default matches EmptyFontColor, for the same reason as the style colour above.
    ''' </summary>
    Private _FontStyleColor As System.Drawing.Color = System.Drawing.Color.FromArgb(82, 81, 99)
    Public Const Colour_MaxLength As Integer = 20
    Private _IconId As Integer
    Private _Icon As Icon.Icon
    ''' <summary>
    ''' A plain flag with no logic in this class. It is not written to XML, so it resets to False on
    ''' a FromXml round trip.
    ''' </summary>
    Private _IsExplorerLoaded As Boolean = False
    Private _Created As Date
    Private _CreatedById As Integer
    Private _CreatedBy_Name As String
    Private _CreatedBy_DisplayName As String
    Private _LastEdited As Date
    Private _LastEditedById As Integer
    Private _LastEditedBy_Name As String

    ''' <summary>
    ''' These four permission strings and CanEdit are stored and serialised as they are. This class
    ''' never parses or applies them.
    ''' </summary>
    Private _UserNames As String
    Private _UserGroups As String
    Private _ViewUserNames As String
    Private _ViewUserGroups As String
    Private _CanEdit As Boolean
#End Region


#Region " Shared methods "

    Public Shared Function Create(ByVal provider As Provider) As FavouriteTab
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New FavouriteTab(provider)
    End Function

    ''' <summary>
    ''' Sets only RecordId and TableId. Every other field keeps its default: no id, no name, UserId
    ''' 0, which means Shared reads True.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As TableId) As FavouriteTab
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim result As FavouriteTab = New FavouriteTab(provider)
      result.RecordId = recordId
      result.TableId = tableId
      Return result
    End Function

#End Region


#Region " Methods "

    Public Property FavouriteTabId() As Integer
      Get
        Return _FavouriteTabId
      End Get
      Set(ByVal value As Integer)
        _FavouriteTabId = value
      End Set
    End Property

    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property

    Public Property TableId() As TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property

    Public Property UserId() As Integer
      Get
        Return _UserId
      End Get
      Set(ByVal value As Integer)
        _UserId = value
      End Set
    End Property

    ''' <summary>
    ''' Sharing is not a separate field but is encoded in UserId. A UserId of 0 means the tab is
    ''' shared.
    ''' </summary>
    Public Property [Shared]() As Boolean
      Get
        If UserId = 0 Then Return True
        Return False
      End Get
      Set(ByVal value As Boolean)
        If value Then
          UserId = 0
        Else
          ' Unsharing hands the tab back to its creator. For example, if CreatedById is 7, UserId
          ' becomes 7. If CreatedById is still 0, UserId becomes 0 and Shared keeps reading True.
          UserId = CreatedById
        End If
      End Set
    End Property

    Public Property SortOrder() As Integer
      Get
        Return _SortOrder
      End Get
      Set(ByVal value As Integer)
        _SortOrder = value
      End Set
    End Property

    Public Property TabType() As TabType
      Get
        Return _TabType
      End Get
      Set(ByVal value As TabType)
        _TabType = value
      End Set
    End Property

    Public Property StyleColor() As System.Drawing.Color
      Get
        Return _StyleColor
      End Get
      Set(ByVal value As System.Drawing.Color)
        _StyleColor = value
      End Set
    End Property

    Public Property FontStyleColor() As System.Drawing.Color
      Get
        Return _FontStyleColor
      End Get
      Set(ByVal value As System.Drawing.Color)
        _FontStyleColor = value
      End Set
    End Property

    ''' <summary>
    ''' The colour is rendered as four decimal bytes in A|R|G|B order. For example,
    ''' ARGB(128,10,20,30) becomes "128|10|20|30". The setter parses that same order back.
    ''' </summary>
    Public Property Colour() As String
      Get
        ' Main color
        Return StyleColor.A.ToString() & "|" & StyleColor.R.ToString() & "|" & StyleColor.G.ToString() & "|" & StyleColor.B.ToString()
      End Get
      Set(ByVal value As String)
        ' An empty or Nothing value resets the colour to EmptyColor, not to the previous value.
        If Not String.IsNullOrEmpty(value) Then
          Dim strArr As String() = value.Split(CChar("|"))
          ' Only the first four parts are used, so "128|10|20|30|99" ignores 99, and fewer than
          ' four parts fall back to EmptyColor. A non-numeric part makes CInt throw
          ' InvalidCastException, and a part outside 0 to 255 makes Color.FromArgb throw
          ' ArgumentException.
          If strArr.Length >= 4 Then
            _StyleColor = System.Drawing.Color.FromArgb(CInt(strArr(0)), CInt(strArr(1)), CInt(strArr(2)), CInt(strArr(3)))
          Else
            _StyleColor = Me.EmptyColor
          End If
        Else
          _StyleColor = Me.EmptyColor
        End If
      End Set
    End Property

    Public Property FontColour() As String
      Get
        ' Font color
        Return FontStyleColor.A.ToString() & "|" & FontStyleColor.R.ToString() & "|" & FontStyleColor.G.ToString() & "|" & FontStyleColor.B.ToString()
      End Get
      Set(ByVal value As String)
        ' The rules match the Colour setter, except that the fallback is EmptyFontColor.
        If Not String.IsNullOrEmpty(value) Then
          Dim strArr As String() = value.Split(CChar("|"))
          If strArr.Length >= 4 Then
            _FontStyleColor = System.Drawing.Color.FromArgb(CInt(strArr(0)), CInt(strArr(1)), CInt(strArr(2)), CInt(strArr(3)))
          Else
            _FontStyleColor = Me.EmptyFontColor
          End If
        Else
          _FontStyleColor = Me.EmptyFontColor
        End If
      End Set
    End Property

    ''' <summary>
    ''' Fallback used by the Colour setter. It must stay equal to the _StyleColor initialiser so
    ''' that defaults and resets agree.
    ''' </summary>
    Private ReadOnly Property EmptyColor() As System.Drawing.Color
      Get
        Return System.Drawing.Color.Azure
      End Get
    End Property

    ''' <summary>
    ''' Fallback used by the FontColour setter. It must stay equal to the _FontStyleColor
    ''' initialiser.
    ''' </summary>
    Private ReadOnly Property EmptyFontColor() As System.Drawing.Color
      Get
        Return System.Drawing.Color.FromArgb(82, 81, 99)
      End Get
    End Property


    Public Property IconId() As Integer
      Get
        Return _IconId
      End Get
      Set(ByVal value As Integer)
        _IconId = value
      End Set
    End Property

    ''' <summary>
    ''' Loaded lazily and only when IconId is positive. The result is cached in _Icon, and a failed
    ''' lookup caches an empty Icon from Create, so later reads do not query again. With IconId 0
    ''' the property returns Nothing.
    ''' </summary>
    Public ReadOnly Property Icon() As Icon.Icon
      Get
        ' Load only the Image ID
        If _Icon Is Nothing AndAlso Me.IconId > 0 Then
          ' TryCast gives Nothing when the provider is not the database provider. That Nothing is
          ' then what LoadById receives.
          Dim databaseProvider As Providers.Database.Provider = TryCast(Me.Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
          _Icon = GartaNia.Fundamentals.Model.Icon.Icon.LoadById(databaseProvider, Me.IconId, True)
          If _Icon Is Nothing Then
            _Icon = GartaNia.Fundamentals.Model.Icon.Icon.Create(Me.Provider)
          End If
        End If
        Return _Icon
      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no icon, for example when IconId is 0, instead of throwing.
    ''' </summary>
    Public ReadOnly Property Icon16x16() As System.Drawing.Image
      Get
        Dim _returnValue As System.Drawing.Image = Nothing
        If Me.Icon IsNot Nothing Then
          _returnValue = Me.Icon.Image16x16
        End If
        Return _returnValue
      End Get
    End Property

    Public Property IsExplorerLoaded() As Boolean
      Get
        Return _IsExplorerLoaded
      End Get
      Set(ByVal value As Boolean)
        _IsExplorerLoaded = value
      End Set
    End Property

    Public Property Created() As Date
      Get
        Return _Created
      End Get
      Set(ByVal value As Date)
        _Created = value
      End Set
    End Property

   ''' <summary>
   ''' Created holds universal time. The getter converts it for display, and the setter converts a
   ''' local value back before storing it.
   ''' </summary>
   Public Property Created_LocalTime() As Date
      Get
         Return Me.Created.ToLocalTime()
      End Get
      Set(ByVal value As Date)
         Created = value.ToUniversalTime()
      End Set
   End Property

    Public Property CreatedById() As Integer
      Get
        Return _CreatedById
      End Get
      Set(ByVal value As Integer)
        _CreatedById = value
      End Set
    End Property

    Public Property CreatedBy_Name() As String
      Get
        Return _CreatedBy_Name
      End Get
      Set(ByVal value As String)
        _CreatedBy_Name = value
      End Set
    End Property

    Public Property CreatedBy_DisplayName() As String
      Get
        Return _CreatedBy_DisplayName
      End Get
      Set(ByVal value As String)
        _CreatedBy_DisplayName = value
      End Set
    End Property

    Public Property LastEdited() As Date
      Get
        Return _LastEdited
      End Get
      Set(ByVal value As Date)
        _LastEdited = value
      End Set
    End Property
    ''' <summary>
    ''' Same conversion as Created_LocalTime, applied to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime() As Date
      Get
        Return Me.LastEdited.ToLocalTime()
      End Get
      Set(ByVal value As Date)
        LastEdited = value.ToUniversalTime()
      End Set
    End Property

    Public Property LastEditedById() As Integer
      Get
        Return _LastEditedById
      End Get
      Set(ByVal value As Integer)
        _LastEditedById = value
      End Set
    End Property

    Public Property LastEditedBy_Name() As String
      Get
        Return _LastEditedBy_Name
      End Get
      Set(ByVal value As String)
        _LastEditedBy_Name = value
      End Set
    End Property

    Public Property UserNames() As String
      Get
        Return _UserNames
      End Get
      Set(ByVal value As String)
        _UserNames = value
      End Set
    End Property

    Public Property UserGroups() As String
      Get
        Return _UserGroups
      End Get
      Set(ByVal value As String)
        _UserGroups = value
      End Set
    End Property

    Public Property ViewUserNames() As String
      Get
        Return _ViewUserNames
      End Get
      Set(ByVal value As String)
        _ViewUserNames = value
      End Set
    End Property

    Public Property ViewUserGroups() As String
      Get
        Return _ViewUserGroups
      End Get
      Set(ByVal value As String)
        _ViewUserGroups = value
      End Set
    End Property

    Public Property CanEdit() As Boolean
      Get
        Return _CanEdit
      End Get
      Set(ByVal value As Boolean)
        _CanEdit = value
      End Set
    End Property

    Public Overrides Sub Reload()
      ' Don't do anything
    End Sub

    ''' <summary>
    ''' A tab counts as new until it has a non-zero FavouriteTabId.
    ''' </summary>
    Public Overrides ReadOnly Property IsNewObject() As Boolean
      Get
        Return Me.FavouriteTabId = 0
      End Get
    End Property

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim ownElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(ownElement, "favouriteTabId", FavouriteTabId)
      SetAttribute(ownElement, "name", Name)
      SetAttribute(ownElement, "recordId", RecordId)
      SetAttribute(ownElement, "tableId", CInt(TableId))
      SetAttribute(ownElement, "userId", UserId)
      ' Colours are written as their "A|R|G|B" text, not as separate attributes. FromXml feeds the
      ' text back through the parsing setters.
      SetAttribute(ownElement, "colour", Colour)
      SetAttribute(ownElement, "fontColour", FontColour)
      SetAttribute(ownElement, "iconId", IconId)
      ' Created and LastEdited are written as stored, in universal time, not their local-time
      ' forms.
      SetAttribute(ownElement, "created", Created)
      SetAttribute(ownElement, "createdById", CreatedById)
      SetAttribute(ownElement, "createdBy_Name", CreatedBy_Name)
      SetAttribute(ownElement, "lastEdited", LastEdited)
      SetAttribute(ownElement, "lastEditedById", LastEditedById)
      SetAttribute(ownElement, "lastEditedBy_Name", LastEditedBy_Name)
      SetAttribute(ownElement, "sortOrder", SortOrder)
      SetAttribute(ownElement, "tabType", CInt(TabType))
      SetAttribute(ownElement, "userNames", UserNames)
      SetAttribute(ownElement, "userGroups", UserGroups)
      SetAttribute(ownElement, "canEdit", CanEdit)
      SetAttribute(ownElement, "viewUserGroups", ViewUserGroups)
      SetAttribute(ownElement, "viewUserNames", ViewUserNames)
      SetAttribute(ownElement, "createdBy_DisplayName", CreatedBy_DisplayName)
      Return ownElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As FavouriteTab
      If currentElement.Name <> GetType(FavouriteTab).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FavouriteTab).Name, currentElement.Name))
      End If

      Dim tab As FavouriteTab = New FavouriteTab(provider)
      tab.FavouriteTabId = GetInteger(currentElement, "favouriteTabId")
      tab.Name = GetString(currentElement, "name")
      tab.RecordId = GetInteger(currentElement, "recordId")
      tab.TableId = CType(GetInteger(currentElement, "tableId"), TableId)
      tab.UserId = GetInteger(currentElement, "userId")
      ' Assigning through Colour runs the parser. A missing or malformed attribute yields
      ' EmptyColor, or throws for non-numeric parts.
      tab.Colour = GetString(currentElement, "colour")
      tab.FontColour = GetString(currentElement, "fontColour")
      tab.IconId = GetInteger(currentElement, "iconId")
      tab.Created = GetDate(currentElement, "created")
      tab.CreatedById = GetInteger(currentElement, "createdById")
      tab.CreatedBy_Name = GetString(currentElement, "createdBy_Name")
      tab.LastEdited = GetDate(currentElement, "lastEdited")
      tab.LastEditedById = GetInteger(currentElement, "lastEditedById")
      tab.LastEditedBy_Name = GetString(currentElement, "lastEditedBy_Name")
      tab.SortOrder = GetInteger(currentElement, "sortOrder")
      tab.TabType = CType(GetInteger(currentElement, "tabType"), TabType)
      tab.UserNames = GetString(currentElement, "userNames")
      tab.UserGroups = GetString(currentElement, "userGroups")
      tab.CanEdit = GetBoolean(currentElement, "canEdit")
      tab.ViewUserGroups = GetString(currentElement, "viewUserGroups")
      tab.ViewUserNames = GetString(currentElement, "viewUserNames")
      tab.CreatedBy_DisplayName = GetString(currentElement, "createdBy_DisplayName")

      Return tab
    End Function
    ''' <summary>
    ''' Loads the Favourite tab with the specified favouriteTabId value.
    ''' </summary>
    ''' <returns>Returns Nothing if no Favourite tab with the specified favouriteTabId value exists.</returns>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal favouriteTabId As Integer) As FavouriteTab
      ' An id of 0 returns Nothing before the provider is checked. After that, the <= 0 test can
      ' only catch negative ids, which throw ArgumentOutOfRangeException.
      If favouriteTabId = 0 Then Return Nothing
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      If favouriteTabId <= 0 Then
        Throw New ArgumentOutOfRangeException("favouriteTabId", favouriteTabId, "The parameter have a value above 0")
      End If

      Return provider.FavouriteTab.LoadById(favouriteTabId)
    End Function

    Public Shared Function LoadByUserId(ByVal provider As Provider, ByVal userId As Integer, Optional ByVal showAll As Boolean = False) As GartaNiaObjectList(Of FavouriteTab)
      CheckProvider(provider, "LoadByUserId")
      ' A non-positive userId returns Nothing rather than an empty list, so callers must test for
      ' Nothing before iterating.
      If userId <= 0 Then Return Nothing
      Return provider.FavouriteTab.LoadByUserId(userId, showAll)
    End Function

    Public Shared Function LoadAllowedByUserId(ByVal provider As Provider, ByVal userId As Integer) As GartaNiaObjectList(Of FavouriteTab)
      CheckProvider(provider, "LoadByUserId")
      ' Same guard as LoadByUserId: for userId 0 or less the provider is not called and Nothing
      ' comes back.
      If userId <= 0 Then Return Nothing
      Return provider.FavouriteTab.LoadAllowedByUserId(userId)
    End Function

    Public Function Save() As Integer
      ' Unlike the Save methods of the other two types, the provider's result is only returned and
      ' is not stored in FavouriteTabId. Callers that need the new id must take it from the return
      ' value.
      Return Provider.FavouriteTab.Save(Me)
    End Function

    Public Sub Delete()
      Provider.FavouriteTab.Delete(FavouriteTabId)
    End Sub

    Public Shared Sub Delete(ByVal provider As Provider, ByVal favouriteTabId As Integer)
      CheckProvider(provider, "Delete")
      provider.FavouriteTab.Delete(favouriteTabId)
    End Sub

    ''' <summary>
    ''' The whole list goes to the provider in one call. This method does not change or check the
    ''' SortOrder values of the tabs.
    ''' </summary>
    Public Shared Sub SaveSort(ByVal provider As Provider, ByVal favouriteTabs As GartaNiaObjectList(Of FavouriteTab))
      CheckProvider(provider, "SaveSort")
      provider.FavouriteTab.SaveSort(favouriteTabs)
    End Sub

#End Region


#Region " Constructor "
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region
    
#Region "Private Functions"

    ''' <summary>
    ''' A third copy of the same guard: the method name lands in the exception's ParamName.
    ''' </summary>
    Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
      End If
    End Sub
#End Region

  End Class

#End Region
End Namespace
