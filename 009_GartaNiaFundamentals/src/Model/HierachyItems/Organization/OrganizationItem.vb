' Models a node of the organization hierarchy: it holds audit data, view flags and search
' properties, and passes each load, rename, reload and delete to the provider's
' OrganizationHierachy component. Instance members load the parent and the children through the
' provider on first access and keep them in fields. The shared Load functions reject a null
' provider and forward to that component; three of them write document thumbnail and preview bytes
' into the current user's home image directory when a web service provider is used with a logged
' user. ToXml and FromXml form a pair: ToXml writes common attributes, then optional ones only
' when they differ from their defaults, then attributes for the concrete subtype, and FromXml
' picks the subtype from the element's tag name and reads the same attributes back. Three shared
' values span all instances: DocumentViewId and FileViewId, which child loading uses, and a
' HasSearchProperties flag that XML conversion sets.
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.FileFolder
Imports System.ComponentModel
Imports System.Xml
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Model.HierachyItems.Organization
  ''' <summary>
  ''' Base for the concrete organization node types (File, Document, OrganizationalUnit, EmailGroup,
  ''' Contact and others), whose fields FromXml and ToXml handle by testing the runtime type of the
  ''' instance.
  ''' </summary>
  Public Class OrganizationItem
    Inherits HierarchyItem

#Region " Class Members "

    ''' <summary>
    ''' Stored in UTC; the *_LocalTime properties convert on each read and write, so there is no
    ''' second copy to keep in step.
    ''' </summary>
    Private _Created As Date
    Private _CreatedBy As UserInformation
    Private _CreatedBy_Name As String
    Private _DeletedBy_Name As String
    Private _CreatedBy_Id As Int32
    Private _LastEdited As Date
    Private _LastEditedBy As UserInformation
    Private _LastEditedBy_Name As String
    Private _NearestOUName As String
    Private _LastEditedBy_Id As Int32
    ''' <summary>
    ''' Shared, not per item: every instance's Items getter passes these two view ids to the
    ''' provider, so they must be set before children are first loaded.
    ''' </summary>
    Private Shared _DocumentViewId As Int32
    Private Shared _FileViewId As Int32
    ''' <summary>
    ''' Cache for the Parent property; Items also fills it on each child it loads, so those children
    ''' never call the provider for their parent.
    ''' </summary>
    Private _Parent As HierarchyItem
    ''' <summary>
    ''' Nothing until Items is first read, and the loaded list is kept after that.
    ''' </summary>
    Private _Items As GartaNiaObjectList(Of HierarchyItem)
    Private _Relevance As Int32
    Private _HasNotes As Boolean
    Private _TasksCount As Int32
    Private _HasShortcut As Boolean
    Private _Discussed As Boolean = False
    Private _Viewed As Boolean = False
    ''' <summary>
    ''' Source list for both dictionaries below; each dictionary is built from it once and is not
    ''' updated when items are added to the list later.
    ''' </summary>
    Private _SearchProperties As GartaNiaObjectList(Of SearchPropertyDescriptor)
    Private _SearchPropertiesDictionary As GartaNiaDictionary(Of String, Object)
    Private _SearchPropertiesIdValuesDictionary As GartaNiaDictionary(Of String, Int32)
    ''' <summary>
    ''' Shared flag set by ToXml and FromXml whenever an item with search properties passes through
    ''' them; nothing in this file sets it back to False.
    ''' </summary>
    Private Shared _HasSearchProperties As Boolean
    Private _Description As String
    ''' <summary>
    ''' 0 counts as no status, so ToXml writes the statusId attribute only for positive values and
    ''' FromXml leaves 0 in place when it is absent.
    ''' </summary>
    Private _Statusid As Int32 = 0
    Private _IdentityValue As String
    Private _IdentityType As Int32 = 0

#End Region ' Class Members

    ''' <summary>
    ''' Friend, so only code in this assembly creates items, as FromXml does through the subtype
    ''' constructors.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#Region " Properties "

    ''' <summary>
    ''' Read by every item's Items getter and by nothing else in this file, so changing it affects
    ''' child lists loaded afterwards, not lists already cached.
    ''' </summary>
    Public Shared Property DocumentViewId As Int32
      Get
        Return _DocumentViewId
      End Get
      Set(value As Int32)
        _DocumentViewId = value
      End Set
    End Property

    Public Shared Property FileViewId As Int32
      Get
        Return _FileViewId
      End Get
      Set(value As Int32)
        _FileViewId = value
      End Set
    End Property

    Public Property Created As Date
      Get
        Return _Created
      End Get
      Set(value As Date)
        _Created = value
      End Set
    End Property

    ''' <summary>
    ''' View of Created in the machine's time zone; for example, a stored 10:00 UTC reads as 12:00
    ''' on a UTC+2 machine, and setting 12:00 there stores 10:00.
    ''' </summary>
    Public Property Created_LocalTime As Date
      Get
        Return Me.Created.ToLocalTime()
      End Get
      Set(value As Date)
        ' ToUniversalTime treats a value of unspecified Kind as local time, so callers should pass
        ' local times here and UTC times to Created directly.
        Me.Created = value.ToUniversalTime()
      End Set
    End Property

    Public Property CreatedBy_Name As String
      Get
        Return _CreatedBy_Name
      End Get
      Set(value As String)
        _CreatedBy_Name = value
      End Set
    End Property

    Public Property DeletedBy_Name As String
      Get
        Return _DeletedBy_Name
      End Get
      Set(value As String)
        _DeletedBy_Name = value
      End Set
    End Property

    Public Property CreatedBy_Id As Int32
      Get
        Return _CreatedBy_Id
      End Get
      Set(value As Int32)
        _CreatedBy_Id = value
      End Set
    End Property

    Public Property LastEdited As Date
      Get
        Return _LastEdited
      End Get
      Set(value As Date)
        _LastEdited = value
      End Set
    End Property

    ''' <summary>
    ''' Same local/UTC conversion as Created_LocalTime, applied to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime As Date
      Get
        Return Me.LastEdited.ToLocalTime()
      End Get
      Set(value As Date)
        Me.LastEdited = value.ToUniversalTime()
      End Set
    End Property

    Public Property LastEditedBy_Name As String
      Get
        Return _LastEditedBy_Name
      End Get
      Set(value As String)
        _LastEditedBy_Name = value
      End Set
    End Property

    Public Property NearestOUName As String
      Get
        Return _NearestOUName
      End Get
      Set(value As String)
        _NearestOUName = value
      End Set
    End Property

    Public Property LastEditedBy_Id As Int32
      Get
        Return _LastEditedBy_Id
      End Get
      Set(value As Int32)
        _LastEditedBy_Id = value
      End Set
    End Property

    ''' <summary>
    ''' Loaded on demand: root items (ParentId 0 or below) always return Nothing, and a failed load
    ''' (Nothing) is tried again on the next read because the cache stays empty.
    ''' </summary>
    Public ReadOnly Property Parent As HierarchyItem
      Get
        If Me.ParentId > 0 AndAlso _Parent Is Nothing Then
          ' Zero time offsets, empty format strings and False for the agenda flag are passed, so
          ' only the node data the provider loads by default is filled in.
          _Parent = Me.Provider.OrganizationHierachy.LoadById(Me.ParentId, Me.ParentType, 0, 0, 0, "", "", "", False)
        End If
        Return _Parent
      End Get
    End Property

    ''' <summary>
    ''' Loads the direct children once and caches them; the list is not refreshed by later reads, so
    ''' changes on the server show up only in a new instance.
    ''' </summary>
    Public ReadOnly Property Items As GartaNiaObjectList(Of HierarchyItem)
      Get
        If _Items Is Nothing Then
          ' Uses the shared DocumentViewId and FileViewId and fixed defaults for the other filters
          ' (plain node type, regular folders, no email group, all favourites) to ask for an
          ' ordinary, unfiltered child list.
          _Items = Me.Provider.OrganizationHierachy.LoadByParent(Me.Id, Me.Type, DocumentViewId, _
            FileViewId, 0, NodeType.PlainNode, False, True, False, False, False, 0, 0, "", "", 0, 0, "", FolderTypes.Regular, EmailGroupType.Undefined, "", _
            False, False, False, False, False, "", False, False, FavouritesListFilter.All, False, 0)

          ' The loop variable is typed OrganizationItem, so every child the provider returns must
          ' be one, or the cast throws InvalidCastException; linking each child back to this
          ' instance keeps its Parent read local.
          For Each _Items_item As OrganizationItem In _Items
            _Items_item._Parent = Me
          Next
        End If
        Return _Items
      End Get
    End Property

    Public Property Relevance As Int32
      Get
        Return _Relevance
      End Get
      Set(value As Int32)
        _Relevance = value
      End Set
    End Property

    Public Property HasNotes As Boolean
      Get
        Return _HasNotes
      End Get
      Set(value As Boolean)
        _HasNotes = value
      End Set
    End Property

    Public Property TasksCount As Int32
      Get
        Return _TasksCount
      End Get
      Set(value As Int32)
        _TasksCount = value
      End Set
    End Property

    Public Property HasShortcut As Boolean
      Get
        Return _HasShortcut
      End Get
      Set(value As Boolean)
        _HasShortcut = value
      End Set
    End Property

    Public Property Discussed As Boolean
      Get
        Return _Discussed
      End Get
      Set(value As Boolean)
        _Discussed = value
      End Set
    End Property

    Public Property Viewed As Boolean
      Get
        Return _Viewed
      End Get
      Set(value As Boolean)
        _Viewed = value
      End Set
    End Property

    ''' <summary>
    ''' This class returns the base's generic time and name values as MinValue or Nothing; its own
    ''' audit data lives in Created, LastEdited and the *_Name properties.
    ''' </summary>
    Public Overrides ReadOnly Property LastEdited_Time As Date
      Get
        Return Date.MinValue
      End Get
    End Property

    Public Overrides ReadOnly Property Created_Time As Date
      Get
        Return Date.MinValue
      End Get
    End Property

    Public Overrides ReadOnly Property Created_Name As String
      Get
        Return Nothing
      End Get
    End Property

    Public Overrides ReadOnly Property LastEdited_Name As String
      Get
        Return Nothing
      End Get
    End Property

    Public Overrides ReadOnly Property Published_Time As Date
      Get
        Return Date.MinValue
      End Get
    End Property

    Public Overrides ReadOnly Property Published_Name As String
      Get
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Never returns Nothing: the getter creates an empty list on first read, which lets FromXml
    ''' call Add on it directly.
    ''' </summary>
    Public Property SearchProperties As GartaNiaObjectList(Of SearchPropertyDescriptor)
      Get
        If _SearchProperties Is Nothing Then
          _SearchProperties = New GartaNiaObjectList(Of SearchPropertyDescriptor)()
        End If
        Return _SearchProperties
      End Get
      Set(value As GartaNiaObjectList(Of SearchPropertyDescriptor))
        _SearchProperties = value
      End Set
    End Property

    ''' <summary>
    ''' Built once from SearchProperties, mapping each PropertyName to its Value; assigning Nothing
    ''' makes the next read rebuild it from the current list.
    ''' </summary>
    Public Property SearchPropertiesDictionary As GartaNiaDictionary(Of String, Object)
      Get
        If _SearchPropertiesDictionary Is Nothing Then
          _SearchPropertiesDictionary = New GartaNiaDictionary(Of String, Object)()
          For Each searchProperty As SearchPropertyDescriptor In SearchProperties
            ' Duplicate names keep the first entry; for example, entries ("Status", "Open", 3) and
            ' ("Status", "Closed", 4) give {"Status": "Open"}.
            If Not _SearchPropertiesDictionary.ContainsKey(searchProperty.PropertyName) Then
              _SearchPropertiesDictionary.Add(searchProperty.PropertyName, searchProperty.Value)
            End If
          Next
        End If
        Return _SearchPropertiesDictionary
      End Get
      Set(value As GartaNiaDictionary(Of String, Object))
        _SearchPropertiesDictionary = value
      End Set
    End Property

    ''' <summary>
    ''' Same build-once rule as SearchPropertiesDictionary, but mapping names to IdValue; with the
    ''' example above this gives {"Status": 3}.
    ''' </summary>
    Public Property SearchPropertiesIdValuesDictionary As GartaNiaDictionary(Of String, Int32)
      Get
        If _SearchPropertiesIdValuesDictionary Is Nothing Then
          _SearchPropertiesIdValuesDictionary = New GartaNiaDictionary(Of String, Int32)
          For Each searchProperty As SearchPropertyDescriptor In SearchProperties
            If Not _SearchPropertiesIdValuesDictionary.ContainsKey(searchProperty.PropertyName) Then
              _SearchPropertiesIdValuesDictionary.Add(searchProperty.PropertyName, searchProperty.IdValue)
            End If
          Next
        End If
        Return _SearchPropertiesIdValuesDictionary
      End Get
      Set(value As GartaNiaDictionary(Of String, Int32))
        _SearchPropertiesIdValuesDictionary = value
      End Set
    End Property

    ''' <summary>
    ''' True once any item has been written or read with search properties during this process.
    ''' </summary>
    Public Shared ReadOnly Property HasSearchProperties As Boolean
      Get
        Return _HasSearchProperties
      End Get
    End Property

    Public Property Description As String
      Get
        Return _Description
      End Get
      Set(value As String)
        _Description = value
      End Set
    End Property

    Public Property StatusId As Integer
      Get
        Return _Statusid
      End Get
      Set(value As Integer)
        _Statusid = value
      End Set
    End Property

    Public Property IdentityValue As String
      Get
        Return _IdentityValue
      End Get
      Set(value As String)
        _IdentityValue = value
      End Set
    End Property

    Public Property IdentityType As Integer
      Get
        Return _IdentityType
      End Get
      Set(value As Integer)
        _IdentityType = value
      End Set
    End Property

#End Region ' Properties

#Region " Methods "

    ''' <summary>
    ''' The provider refreshes this instance in place, and the reloaded event fires only after that
    ''' call returns, so handlers see the new values.
    ''' </summary>
    Public Overrides Sub Reload()
      Me.Provider.OrganizationHierachy.Reload(Me)
      OnObjectReloaded()
    End Sub

    ''' <summary>
    ''' If the provider's Delete throws, the exception skips the deleted event, so handlers run only
    ''' after a delete that completed.
    ''' </summary>
    Public Sub Delete()
      Me.Provider.OrganizationHierachy.Delete(Me)
      OnObjectDeleted()
    End Sub

    ''' <summary>
    ''' Asks the provider to reload the children; this method does not clear the cached _Items list.
    ''' </summary>
    Public Sub ReloadChildren()
      Me.Provider.OrganizationHierachy.ReloadChildren(Me)
    End Sub

    ''' <summary>
    ''' Loads the first page of children after nextNodeId/nextNodeType with the same fixed filter
    ''' defaults as Items, but with view ids the caller passes in.
    ''' </summary>
    Public Overloads Shared Function LoadByParent(provider As Provider, parent As OrganizationalUnit, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim pc As Provider = Nothing
      ' A web service provider is cloned so the load runs on its own instance; other providers are
      ' used as they are.
      If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
        pc = CType(provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone()
      Else
        pc = provider
      End If

      Dim items As GartaNiaObjectList(Of HierarchyItem)
      ' The Finally block runs even when the load throws, so the clone is disposed in both cases
      ' and the exception still reaches the caller.
      Try
        If pc IsNot Nothing Then
          items = pc.OrganizationHierachy.LoadByParent(parent.Id, parent.Type, documentViewId, fileViewId, nextNodeId, nextNodeType, False, True, False, False, False, 0, 0, "", "", 0, 0, "", FolderTypes.Regular, EmailGroupType.Undefined, String.Empty, _
                 False, False, False, False, False, String.Empty, False, False, FavouritesListFilter.All, False, 0)
        Else
          items = provider.OrganizationHierachy.LoadByParent(parent.Id, parent.Type, documentViewId, fileViewId, nextNodeId, nextNodeType, False, True, False, False, False, 0, 0, "", "", 0, 0, "", FolderTypes.Regular, EmailGroupType.Undefined, String.Empty, _
                 False, False, False, False, False, String.Empty, False, False, FavouritesListFilter.All, False, 0)
        End If
      Finally
        ' Disposes only a clone, never the provider the caller passed in, which the reference
        ' comparison tells apart.
        If pc IsNot Nothing AndAlso pc IsNot provider Then
          pc.Dispose()
        End If
        pc = Nothing
      End Try

      Return items
    End Function

    ''' <summary>
    ''' Full-parameter variant: it forwards the caller's arguments to the provider and fills the
    ''' provider's remaining trailing arguments with fixed values.
    ''' </summary>
    Public Overloads Shared Function LoadByParent(provider As Provider, parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOffline As Boolean,
                                                  logAction As Boolean, loadOnlyPublishedTemplates As Boolean, isOpenedFromFavouriteTab As Boolean, isRootForOfflineFolder As Boolean, shortCutId As Int32, explorerViewId As Integer,
                                                  dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, _
                                                  Optional isImageFolder As FolderTypes = FolderTypes.Regular, Optional emailGroup As EmailGroupType = EmailGroupType.Undefined, Optional emailGroupName As String = "", _
                                                  Optional loadAllEmailGroupDocuments As Boolean = False, Optional loadCustomData As Boolean = False, Optional loadItemsForEmailGroup As Boolean = False, _
                                                  Optional loadEmailsWithoutEmailGroups As Boolean = False, Optional fillCustomColumns As Boolean = False) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' The literals after loadEmailsWithoutEmailGroups are fixed for every call, so callers
      ' cannot change those provider options through this overload.
      Dim entities As GartaNiaObjectList(Of HierarchyItem) = provider.OrganizationHierachy.LoadByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, _
        isOffline, logAction, loadOnlyPublishedTemplates, isOpenedFromFavouriteTab, isRootForOfflineFolder, shortCutId, explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, _
        isImageFolder, emailGroup, emailGroupName, loadAllEmailGroupDocuments, loadCustomData, loadItemsForEmailGroup, loadEmailsWithoutEmailGroups, False, "", False, fillCustomColumns, FavouritesListFilter.All, False, 0)
      Return entities
    End Function

    ''' <summary>
    ''' Each of the following shared functions checks the provider first and then delegates the
    ''' query as it is.
    ''' </summary>
    Public Shared Function LoadAgendaAttachmentsByParent(provider As Provider, agendaItemId As Int32) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadAgendaAttachmentsByParent(agendaItemId)
    End Function

    Public Shared Function LoadDailyMailAttachmentsByParent(provider As Provider, parentId As Int32, parentType As NodeType, isParentJournalized As Boolean) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadDailyMailAttachmentsByParent(parentId, parentType, isParentJournalized)
    End Function

    Public Shared Function LoadTemplatesByTitle(provider As Provider, searchFor As String) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadTemplatesByTitle(searchFor)
    End Function

    Public Shared Function LoadTemplatesByTitleAndRoot(provider As Provider, searchFor As String, rootId As Int32) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadTemplatesByTitleAndRoot(searchFor, rootId)
    End Function

    ''' <summary>
    ''' Only folder-like parents can hold documents here: ObjectLink is treated as Taxonomy, and any
    ''' other type gets an empty list without a provider call.
    ''' </summary>
    Public Shared Function LoadDocumentsByParent(provider As Provider, parentId As Int32, parentType As NodeType) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      If parentType = NodeType.ObjectLink Then
        parentType = NodeType.Taxonomy
      End If
      ' For example, Folder or ObjectLink (sent on as Taxonomy) reach the provider, while
      ' PlainNode returns an empty list at once.
      If parentType <> NodeType.Taxonomy AndAlso parentType <> NodeType.Folder Then
        Return New GartaNiaObjectList(Of HierarchyItem)
      Else
        Return provider.OrganizationHierachy.LoadDocumentsByParent(parentId, parentType)
      End If
    End Function

    ''' <summary>
    ''' Returns the number of documents under the parent whose name and extension match, as counted
    ''' by the provider.
    ''' </summary>
    Public Shared Function LoadDuplicateDocumentNamesCountByParent(provider As Provider, parentId As Int32, parentType As NodeType, nameToCheck As String, extension As String) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadDuplicateDocumentNamesCountByParent(parentId, parentType, nameToCheck, extension)
    End Function

    ''' <summary>
    ''' parentIds and parentTypes are passed as text unchanged; their format is whatever the
    ''' provider expects.
    ''' </summary>
    Public Shared Function LoadAttachmentsByParents(provider As Provider, parentIds As String, parentTypes As String, explorerViewId As Int32) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadAttachmentsByParents(parentIds, parentTypes, explorerViewId)
    End Function

    Public Shared Function LoadDocumentsByMailListTypeId(provider As Provider, mailListTypeId As Int32, dateFrom As Date, dateTo As Date) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadDocumentsByMailListTypeId(mailListTypeId, dateFrom, dateTo)
    End Function

    ''' <summary>
    ''' Returns the root organizational unit of the hierarchy.
    ''' </summary>
    Public Shared Function LoadOrganizationRoot(provider As Provider) As OrganizationalUnit
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadOrganizationRoot
    End Function

    ''' <summary>
    ''' Loads a single item; for documents from a web service provider with a logged user, it also
    ''' writes the thumbnail and preview bytes to disk and drops them from the object.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, Id As Integer, type As NodeType, localOffsetHoursSummer As Int32, localOffsetHoursWinter As Int32,
       explorerViewId As Integer, dateFormat As String, timeFormat As String, _
       cultureName As String, isAgendaItem As Boolean) As OrganizationItem
      ' Id 0 returns Nothing before the provider check, so a null provider does not throw in that
      ' case.
      If Id = 0 Then
        Return Nothing
      End If
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim entity As OrganizationItem = provider.OrganizationHierachy.LoadById(Id, type, localOffsetHoursSummer, localOffsetHoursWinter, explorerViewId, dateFormat, timeFormat, cultureName, isAgendaItem)
      ' Put thumbnail into home directory
      If entity IsNot Nothing AndAlso TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then
        ' Only Document instances carry thumbnail and preview content; other types skip the file
        ' writes but still reach GC.Collect below.
        If TypeOf entity Is GartaNia.Fundamentals.Model.HierachyItems.Organization.Document Then
          Dim _doc As Document = CType(entity, Document)
          ' The directory and the item path are joined by plain string concatenation, so
          ' PathToThumbnail and PathToPreview must supply any separator themselves.
          Dim path As String = provider.CurrentUser.HomeImageDirectory & _doc.PathToThumbnail
          GartaNia.Fundamentals.Functions.File.SaveFile(_doc.ThumbnailFileContent, path)
          path = provider.CurrentUser.HomeImageDirectory & _doc.PathToPreview
          GartaNia.Fundamentals.Functions.File.SaveFile(_doc.PreviewFileContent, path)
          ' Cleared only after both files are saved, so the returned object no longer holds the
          ' image bytes in memory.
          _doc.ThumbnailFileContent = Nothing
          _doc.PreviewFileContent = Nothing
        End If

        ' Forces a full garbage collection right after the byte arrays lose their last reference
        ' in this method.
        GC.Collect()

      End If

      Return entity
    End Function

    ''' <summary>
    ''' A null or empty idList returns Nothing rather than an empty list, and does so before the
    ''' provider is checked.
    ''' </summary>
    Public Shared Function LoadByIdList(provider As Provider, idList As String, type As NodeType, searchResultViewId As Int32, localOffsetHoursSummer As Int32, localOffsetHoursWinter As Int32, dateFormat As String, timeFormat As String, cultureName As String) As GartaNiaObjectList(Of OrganizationItem)
      If String.IsNullOrEmpty(idList) Then
        Return Nothing
      End If
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadByIdList(idList, type, searchResultViewId, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat, cultureName)
    End Function

    ''' <summary>
    ''' Delegates the query for files linked to the given contact account to the provider as it is.
    ''' </summary>
    Public Shared Function LoadFilesByContactAccount(provider As Provider, account As String) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadFilesByContactAccount(account)
    End Function

    ''' <summary>
    ''' Delegates to the provider, passing separate part ids for files and for documents along with
    ''' the view, format and offset settings.
    ''' </summary>
    Public Shared Function LoadHierarchyItemsForContact(provider As Provider, contactId As Int32, partIdForFiles As Int32, partIdForDocuments As Int32, explorerViewId As Int32, dateFormat As String,
                                                        timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, tableId As Integer, cultureName As String) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadHierarchyItemsForContact(contactId, partIdForFiles, partIdForDocuments, explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, tableId, cultureName)
    End Function

    ''' <summary>
    ''' Renames the node on the provider side only; no loaded instance is updated here.
    ''' </summary>
    Public Shared Sub SaveName(provider As Provider, itemId As Int32, itemType As NodeType, newName As String)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      provider.OrganizationHierachy.SaveName(itemId, itemType, newName)
    End Sub

    ''' <summary>
    ''' Loads favourite templates and, like LoadById, saves each Document's thumbnail and preview
    ''' locally when a web service provider with a logged user is used.
    ''' </summary>
    Public Shared Function LoadFavouriteTemplates(provider As Provider, loadOnlyPublishedTemplates As Boolean, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim result As GartaNiaObjectList(Of HierarchyItem) = provider.OrganizationHierachy.LoadFavouriteTemplates(loadOnlyPublishedTemplates, loadOnlyDocx)

      ' The Count check skips the loop and the forced collection when nothing came back.
      If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider AndAlso provider.LoggedUserUsed AndAlso result IsNot Nothing AndAlso result.Count > 0 Then
        Dim Path As String
        For Each item As HierarchyItem In result
          If TypeOf item Is GartaNia.Fundamentals.Model.HierachyItems.Organization.Document Then
            Dim _doc As Document = CType(item, Document)
            Path = provider.CurrentUser.HomeImageDirectory & _doc.PathToThumbnail
            GartaNia.Fundamentals.Functions.File.SaveFile(_doc.ThumbnailFileContent, Path)
            Path = provider.CurrentUser.HomeImageDirectory & _doc.PathToPreview
            GartaNia.Fundamentals.Functions.File.SaveFile(_doc.PreviewFileContent, Path)
            ' Each document's bytes are dropped right after its files are written, and one
            ' collection runs after the whole loop rather than one per item.
            _doc.ThumbnailFileContent = Nothing
            _doc.PreviewFileContent = Nothing
          End If
        Next
        GC.Collect()

      End If

      Return result

    End Function

    ''' <summary>
    ''' Delegates to the provider as it is; unlike the other favourite loader, no thumbnail or
    ''' preview files are written here.
    ''' </summary>
    Public Shared Function LoadFavouritePhraseLibraryTemplates(provider As Provider) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadFavouritePhraseLibraryTemplates()
    End Function

    ''' <summary>
    ''' Same local thumbnail and preview handling as LoadFavouriteTemplates, for the templates under
    ''' a single parent.
    ''' </summary>
    Public Shared Function LoadTemplatesByParent(provider As Provider, parentId As Int32, parentType As NodeType, loadOnlyPublishedTemplates As Boolean, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim result As GartaNiaObjectList(Of HierarchyItem) = provider.OrganizationHierachy.LoadTemplatesByParent(parentId, parentType, loadOnlyPublishedTemplates, loadOnlyDocx)

      If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider AndAlso provider.LoggedUserUsed AndAlso result IsNot Nothing AndAlso result.Count > 0 Then
        Dim Path As String

        For Each item As HierarchyItem In result
          If TypeOf item Is GartaNia.Fundamentals.Model.HierachyItems.Organization.Document Then
            Dim _doc As Document = CType(item, Document)
            Path = provider.CurrentUser.HomeImageDirectory & _doc.PathToThumbnail
            GartaNia.Fundamentals.Functions.File.SaveFile(_doc.ThumbnailFileContent, Path)
            Path = provider.CurrentUser.HomeImageDirectory & _doc.PathToPreview
            GartaNia.Fundamentals.Functions.File.SaveFile(_doc.PreviewFileContent, Path)
            _doc.ThumbnailFileContent = Nothing
            _doc.PreviewFileContent = Nothing
          End If
        Next
        GC.Collect()

      End If

      Return result
    End Function

    ''' <summary>
    ''' Delegates to the provider as it is; no local files are written for the templates returned.
    ''' </summary>
    Public Shared Function LoadAllAgendaTemplates(provider As Provider) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadAllAgendaTemplates()
    End Function

    ''' <summary>
    ''' Reports whether a shortcut to the object already sits under the given parent.
    ''' </summary>
    Public Shared Function ShortcutExists(provider As Provider, parentId As Int32, parentType As NodeType, objectId As Int32, objectType As NodeType) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.ShortcutExists(parentId, parentType, objectId, objectType)
    End Function

    ''' <summary>
    ''' Returns the places where shortcuts to the object exist.
    ''' </summary>
    Public Shared Function LoadShortcutLocations(provider As Provider, objectId As Int32, objectType As NodeType) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadShortcutLocations(objectId, objectType)
    End Function

    ''' <summary>
    ''' Accepts a "id,type;id,type" list of mixed node types and makes one LoadByIdList call per
    ''' distinct type, adding the results together.
    ''' </summary>
    Public Shared Function LoadByIdAndTypeList(provider As Provider, idAndTypeList As String, searchResultViewId As Int32, localOffsetHoursSummer As Int32, localOffsetHoursWinter As Int32,
        dateFormat As String, timeFormat As String, cultureName As String) As GartaNiaObjectList(Of OrganizationItem)
      ' Null or empty input returns Nothing, before the provider is checked.
      If String.IsNullOrEmpty(idAndTypeList) Then
        Return Nothing
      End If
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      'First create list of link item. 
      Dim linkItems As GartaNiaObjectList(Of LoadByIdAndTypeListNodeItem) = New GartaNiaObjectList(Of LoadByIdAndTypeListNodeItem)
      Dim nodeTypes As GartaNiaObjectList(Of NodeType) = New GartaNiaObjectList(Of NodeType)
      ' For example, "5,Folder;7,Taxonomy;9,Folder" gives the pairs (5, Folder), (7, Taxonomy),
      ' (9, Folder) and the types Folder and Taxonomy, in the order they first appear.
      For Each item In idAndTypeList.Split(";"c)
        ' Entries with fewer than two comma parts, such as an empty piece after a trailing ";",
        ' are skipped; parts after the second are ignored.
        If item.Split(","c).Count >= 2 Then
          Dim nodeId As Int32 = CInt(item.Split(","c)(0))
          ' Enum.Parse accepts either a member name or its numeric value; an unknown name throws
          ' ArgumentException, and a non-numeric id makes CInt above throw.
          Dim itemNodeType As NodeType = CType([Enum].Parse(GetType(NodeType), item.Split(","c)(1)), NodeType)
          If Not nodeTypes.Contains(itemNodeType) Then
            nodeTypes.Add(itemNodeType)
          End If
          linkItems.Add(New LoadByIdAndTypeListNodeItem() With {.NodeId = nodeId, .NodeType = itemNodeType})
        End If
      Next
      ' Results are grouped by type in first-seen order, not in input order; with the example
      ' above, ids "5,9" load as Folder and then "7" as Taxonomy.
      Dim entities As New GartaNiaObjectList(Of OrganizationItem)
      For Each currentNodeType As NodeType In nodeTypes
        entities.AddRange(provider.OrganizationHierachy.LoadByIdList(String.Join(",", (From d In linkItems Where d.NodeType = currentNodeType Select nodeIdText = d.NodeId.ToString()).ToArray), _
          currentNodeType, searchResultViewId, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat, cultureName))
      Next
      Return entities
    End Function

    Public Shared Function LoadSharedToOneDriveDocuments(provider As Provider, dateFormat As String, timeFormat As String, localOffsetHours As Int32, cultureName As String) As GartaNiaObjectList(Of HierarchyItem)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.LoadSharedToOneDriveDocuments(dateFormat, timeFormat, localOffsetHours, cultureName)
    End Function

    ''' <summary>
    ''' Passes the action text to the provider for the given record and table, and returns the
    ''' provider's text result unchanged.
    ''' </summary>
    Public Shared Function ApplyProperties(provider As Provider, id As Int32, tableId As TableId, applyPropertiesAction As String) As String
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.OrganizationHierachy.ApplyProperties(id, tableId, applyPropertiesAction)
    End Function

    ''' <summary>
    ''' Serializes this item: mandatory attributes are always written, optional ones only when set,
    ''' so FromXml must treat a missing optional attribute as its default.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      ' The base class creates the element; the tag name it uses must match the class name,
      ' because FromXml chooses the type to create from it.
      Dim newElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(newElement, "id", Id)
      SetAttribute(newElement, "type", Type)
      SetAttribute(newElement, "displayName", DisplayName)
      SetAttribute(newElement, "parentId", ParentId)
      SetAttribute(newElement, "parentType", ParentType)

      ' Zero counts, False flags and empty names are left out to keep the XML small; FromXml
      ' checks for these attributes before reading them.
      If Me.AmountOfNewItems > 0 Then
        SetAttribute(newElement, "amountOfNewItems", Me.AmountOfNewItems)
      End If

      If Me.StatusId > 0 Then
        SetAttribute(newElement, "statusId", Me.StatusId)
      End If

      ' Custom columns go into a child element named customColumns, which FromXml looks for with
      ' SelectSingleNode.
      If Me.CustomColumns IsNot Nothing Then
        Me.CustomColumns.ToXml(newElement, "customColumns")
      End If

      If Me.ExplorerColumnDescriptorResponse IsNot Nothing Then
        SetAttribute(newElement, "columnResponse", Me.PackExplorerColumnDescriptorResponse())
      End If

      If Me.ExplorerCellFormattingRuleResponse IsNot Nothing Then
        SetAttribute(newElement, "ruleResponse", Me.ExplorerCellFormattingRuleResponse.ToXmlString())
      End If

      ' Each TryCast below adds the fields of one concrete subtype; a type that matches none of
      ' them keeps only the common attributes.
      If Me IsNot Nothing Then
        SetAttribute(newElement, "created", Me.Created)
        SetAttribute(newElement, "createdById", Me.CreatedBy_Id)
        SetAttribute(newElement, "createdByName", Me.CreatedBy_Name)
        SetAttribute(newElement, "deletedByName", Me.DeletedBy_Name)
        SetAttribute(newElement, "permissionRootRecordId", Me.PermissionRootRecordId)
        SetAttribute(newElement, "permissionRootTableId", Me.PermissionRootTableId)
        SetAttribute(newElement, "lastEdited", Me.LastEdited)
        SetAttribute(newElement, "lastEditedById", Me.LastEditedBy_Id)
        SetAttribute(newElement, "lastEditedByName", Me.LastEditedBy_Name)
        If Not String.IsNullOrEmpty(Me.NearestOUName) Then
          SetAttribute(newElement, "nearestOUName", Me.NearestOUName)
        End If
        If Me.HasNotes Then
          SetAttribute(newElement, "hasNotes", Me.HasNotes)
        End If

        If Me.HasShortcut Then
          SetAttribute(newElement, "hasShortcut", Me.HasShortcut)
        End If

        If Me.IsInFavourites Then
          SetAttribute(newElement, "isInFavourites", Me.IsInFavourites)
        End If

        If Me.TasksCount > 0 Then
          SetAttribute(newElement, "tasksCount", Me.TasksCount)
        End If

        If Me.Relevance > 0 Then
          SetAttribute(newElement, "relevance", Me.Relevance)
        End If

        If Me.Discussed Then
          SetAttribute(newElement, "discussed", Me.Discussed)
        End If


        ' File, Document, EmailGroup, EmailConversationGroup and FileFolder write their own
        ' attributes through their ToXml(element) overloads; the others are written inline here.
        Dim curFile As File = TryCast(Me, File)
        If curFile IsNot Nothing Then
          curFile.ToXml(newElement)
        End If

        Dim curDocument As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.Document)
        If curDocument IsNot Nothing Then
          curDocument.ToXml(newElement)
        End If

        Dim curEmailGroup As GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup)
        If curEmailGroup IsNot Nothing Then
          curEmailGroup.ToXml(newElement)
        End If

        ' The description attribute of a conversation group is written here, and FromXml reads it
        ' back as Description.
        Dim curConversationEmails As GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailConversationGroup = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailConversationGroup)
        If curConversationEmails IsNot Nothing Then
          SetAttribute(newElement, "description", curConversationEmails.Description)
          curConversationEmails.ToXml(newElement)
        End If

        ' Sorting is always written, since FromXml reads it without a presence check.
        Dim ou As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit)
        If ou IsNot Nothing Then
          If Not String.IsNullOrEmpty(ou.Description) Then
            SetAttribute(newElement, "description", ou.Description)
          End If
          SetAttribute(newElement, "sorting", ou.Sorting)
        End If

        Dim ouf As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder)
        If ouf IsNot Nothing Then
          SetAttribute(newElement, "ouId", ouf.OUId)
          If Not String.IsNullOrEmpty(ouf.Description) Then
            SetAttribute(newElement, "description", ouf.Description)
          End If
        End If

        Dim ff As GartaNia.Fundamentals.Model.HierachyItems.Organization.FileFolder = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.FileFolder)
        If ff IsNot Nothing Then
          ff.ToXml(newElement)
        End If

        Dim fm As GartaNia.Fundamentals.Model.HierachyItems.Organization.FormFolder = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.FormFolder)
        If fm IsNot Nothing Then
          SetAttribute(newElement, "fileId", fm.FileId)
          SetAttribute(newElement, "description", fm.Description)
          SetAttribute(newElement, "fileStatusId", fm.FileStatusId)
          SetAttribute(newElement, "parentFileIsLocked", fm.ParentFileIsLocked)
        End If

        Dim fd As GartaNia.Fundamentals.Model.HierachyItems.Organization.FormData = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.FormData)
        If fd IsNot Nothing Then
          SetAttribute(newElement, "customData", fd.CustomData)
          SetAttribute(newElement, "fileId", fd.FileId)
          SetAttribute(newElement, "formName", fd.FormName)
        End If

        Dim favFolder As FavouriteFolder = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.FavouriteFolder)
        If favFolder IsNot Nothing Then
          SetAttribute(newElement, "tableId", favFolder.TableId)
        End If

        Dim contactFolder As GartaNia.Fundamentals.Model.HierachyItems.Organization.Contact = TryCast(Me, GartaNia.Fundamentals.Model.HierachyItems.Organization.Contact)
        If contactFolder IsNot Nothing Then
          SetAttribute(newElement, "synchronizeSource", contactFolder.SynchronizeSource)
          SetAttribute(newElement, "synchronizeIdentifier", contactFolder.SynchronizeIdentifier)
          SetAttribute(newElement, "customData", contactFolder.CustomData)
          SetAttribute(newElement, "tableId", contactFolder.TableId)
          SetAttribute(newElement, "contactTypeId", contactFolder.ContactTypeId)
          SetAttribute(newElement, "iconId", contactFolder.IconId)
          SetAttribute(newElement, "isPrimary", contactFolder.IsPrimary)
          SetAttribute(newElement, "disabled", contactFolder.Disabled)
        End If
      End If


      ' Read from the field, not the property, so serializing does not create an empty list; the
      ' shared flag is set only when at least one property exists.
      If Me._SearchProperties IsNot Nothing AndAlso Me._SearchProperties.Count > 0 Then
        OrganizationItem._HasSearchProperties = True
        Dim searchPropertiesElement As XmlElement
        searchPropertiesElement = parentElement.OwnerDocument.CreateElement("searchProperties")

        For Each searchProperty As SearchPropertyDescriptor In Me._SearchProperties
          Dim searchPropertyElement As XmlElement
          searchPropertyElement = parentElement.OwnerDocument.CreateElement("searchProperty")

          Dim att As XmlAttribute
          att = parentElement.OwnerDocument.CreateAttribute("propertyName")
          att.Value = searchProperty.PropertyName
          searchPropertyElement.Attributes.Append(att)

          att = parentElement.OwnerDocument.CreateAttribute("type")
          ' The field type is stored as its integer value, which FromXml converts back with CType.
          att.Value = CInt(searchProperty.Type).ToString()
          searchPropertyElement.Attributes.Append(att)

          att = parentElement.OwnerDocument.CreateAttribute("value")
          ' A Nothing value is written as an empty string, and every value comes back from FromXml
          ' as a string; for example, an Int32 value of 42 is written "42" and read back as the
          ' string "42".
          If searchProperty.Value IsNot Nothing Then
            att.Value = searchProperty.Value.ToString()
          Else
            att.Value = String.Empty
          End If
          searchPropertyElement.Attributes.Append(att)

          att = parentElement.OwnerDocument.CreateAttribute("idValue")
          att.Value = searchProperty.IdValue.ToString()
          searchPropertyElement.Attributes.Append(att)

          searchPropertiesElement.AppendChild(searchPropertyElement)
        Next
        newElement.AppendChild(searchPropertiesElement)
      End If

      ' The finished element is appended to parentElement and also returned so callers can add
      ' more to it.
      parentElement.AppendChild(newElement)
      Return newElement
    End Function


    ''' <summary>
    ''' Version 1.0 of the user-friendly format uses the same layout as ToXml, which
    ''' FromUserFriendlyXmlVersion1_0 mirrors when reading.
    ''' </summary>
    Protected Overrides Function ToUserFriendlyXmlVersion1_0(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Return Me.ToXml(parentElement)
    End Function


    ''' <summary>
    ''' Builds the right subtype from an element written by ToXml, choosing the class by tag name
    ''' and then reading the common and then the type-specific attributes.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, ByVal currentElement As XmlElement) As HierarchyItem
      Dim newObject As HierarchyItem

      ' The tag must equal the simple class name; for example, an element named Document creates a
      ' Document, and Folder and Topic create taxonomy items rather than organization items.
      Select Case currentElement.Name
        Case GetType(File).Name
          newObject = New File(provider)
        Case GetType(FileFolder).Name
          newObject = New FileFolder(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Organization.Document).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Organization.Document(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Folder).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Folder(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Topic).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Topic(provider)
        Case GetType(FormFolder).Name
          newObject = New FormFolder(provider)
        Case GetType(FormData).Name
          newObject = New FormData(provider)
        Case GetType(FavouriteFolder).Name
          newObject = New FavouriteFolder(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Organization.Contact).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Organization.Contact(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Organization.SavedSearch).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Organization.SavedSearch(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailConversationGroup).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailConversationGroup(provider)
        Case GetType(GartaNia.Fundamentals.Model.HierachyItems.Organization.TemplateFolder).Name
          newObject = New GartaNia.Fundamentals.Model.HierachyItems.Organization.TemplateFolder(provider)
        ' Any other tag name throws ArgumentException, so a new subtype needs a case here as well
        ' as its ToXml handling.
        Case Else
          Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(HierarchyItem).Name, currentElement.Name))
      End Select
      ' Id, type, display name and parent link are read without presence checks because ToXml
      ' always writes them.
      With newObject
        .Id = GetInteger(currentElement, "id")
        .Type = GetInteger(currentElement, "type")
        .DisplayName = GetString(currentElement, "displayName")
        .ParentId = GetInteger(currentElement, "parentId")
        .ParentType = GetInteger(currentElement, "parentType")
        ' Optional parts are read only when present, matching ToXml, which leaves them out when
        ' they are empty or zero.
        If currentElement.HasAttribute("amountOfNewItems") Then
          .AmountOfNewItems = GetInteger(currentElement, "amountOfNewItems")
        End If
        If currentElement.SelectSingleNode("customColumns") IsNot Nothing Then
          .CustomColumns = GartaNiaObjectList(Of ExplorerColumnDescriptor).FromXml(provider.ExplorerColumnDescriptor, currentElement, "customColumns")
        End If
        If currentElement.HasAttribute("columnResponse") Then
          .ExplorerColumnDescriptorResponse = UnPackExplorerColumnDescriptorResponse(GetString(currentElement, "columnResponse"))
        End If

        If currentElement.HasAttribute("ruleResponse") Then
          .ExplorerCellFormattingRuleResponse = GartaNiaObjectList(Of Integer).FromXmlString(GetString(currentElement, "ruleResponse"))
        End If
      End With


      ' Organization items get the audit and flag attributes; taxonomy items take the ElseIf
      ' branch below instead.
      If TypeOf newObject Is OrganizationItem Then
        With CType(newObject, OrganizationItem)
          .Created = GetDate(currentElement, "created")
          .CreatedBy_Id = GetInteger(currentElement, "createdById")
          .CreatedBy_Name = GetString(currentElement, "createdByName")
          .DeletedBy_Name = GetString(currentElement, "deletedByName")
          .LastEdited = GetDate(currentElement, "lastEdited")
          .LastEditedBy_Id = GetInteger(currentElement, "lastEditedById")
          .LastEditedBy_Name = GetString(currentElement, "lastEditedByName")
          ' Attributes that ToXml may leave out are read only when present, so the field initial
          ' values (False, 0, Nothing) stand for missing ones.
          If currentElement.Attributes("permissionRootRecordId") IsNot Nothing Then
            .PermissionRootRecordId = GetInteger(currentElement, "permissionRootRecordId")
          End If
          If currentElement.Attributes("permissionRootTableId") IsNot Nothing Then
            .PermissionRootTableId = GetInteger(currentElement, "permissionRootTableId")
          End If
          If currentElement.Attributes("nearestOUName") IsNot Nothing Then
            .NearestOUName = GetString(currentElement, "nearestOUName")
          End If
          If currentElement.Attributes("hasNotes") IsNot Nothing Then
            .HasNotes = GetBoolean(currentElement, "hasNotes")
          End If
          If currentElement.Attributes("isInFavourites") IsNot Nothing Then
            .IsInFavourites = GetBoolean(currentElement, "isInFavourites")
          End If
          If currentElement.Attributes("tasksCount") IsNot Nothing Then
            .TasksCount = GetInteger(currentElement, "tasksCount")
          End If
          If currentElement.Attributes("relevance") IsNot Nothing Then
            .Relevance = GetInteger(currentElement, "relevance")
          End If
          If currentElement.Attributes("hasShortcut") IsNot Nothing Then
            .HasShortcut = GetBoolean(currentElement, "hasShortcut")
          End If
          If currentElement.Attributes("isInFavourites") IsNot Nothing Then
            .IsInFavourites = GetBoolean(currentElement, "isInFavourites")
          End If
          If currentElement.Attributes("discussed") IsNot Nothing Then
            .Discussed = GetBoolean(currentElement, "discussed")
          End If
          If currentElement.Attributes("statusId") IsNot Nothing Then
            .StatusId = GetInteger(currentElement, "statusId")
          End If
          ' Each searchProperty child must carry all four attributes; a missing one makes
          ' Attributes(name) return Nothing, and reading its Value then throws
          ' NullReferenceException.
          Dim searchPropertiesNode As XmlNode
          searchPropertiesNode = currentElement.SelectSingleNode("searchProperties")
          If searchPropertiesNode IsNot Nothing Then
            OrganizationItem._HasSearchProperties = True
            For Each node As XmlNode In searchPropertiesNode.ChildNodes
              Dim searchProperty As SearchPropertyDescriptor
              searchProperty = New SearchPropertyDescriptor
              searchProperty.PropertyName = node.Attributes("propertyName").Value
              ' The type text written by ToXml is numeric, for example "3", which CType turns into
              ' the enum member with that value.
              searchProperty.Type = CType(node.Attributes("type").Value, BaseFieldType)
              searchProperty.Value = node.Attributes("value").Value
              searchProperty.IdValue = CInt(node.Attributes("idValue").Value)
              .SearchProperties.Add(searchProperty)
            Next
          End If
        End With

        ' File, Document and FileFolder read their own attributes through their FromXml(element)
        ' overloads, matching what their ToXml overloads wrote.
        Dim curFile As File = TryCast(newObject, File)
        If curFile IsNot Nothing Then
          curFile.FromXml(currentElement)
        End If

        Dim curDocument As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.Document)
        If curDocument IsNot Nothing Then
          curDocument.FromXml(currentElement)
        End If

        ' sorting is read without a presence check, matching ToXml, which always writes it for
        ' organizational units.
        Dim ou As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit)
        If ou IsNot Nothing Then
          If currentElement.HasAttribute("description") Then
            ou.Description = GetString(currentElement, "description")
          End If
          ou.Sorting = GetInteger(currentElement, "sorting")
        End If

        Dim ouf As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder)
        If ouf IsNot Nothing Then
          ouf.OUId = GetInteger(currentElement, "ouId")
          If currentElement.HasAttribute("description") Then
            ouf.Description = GetString(currentElement, "description")
          End If
        End If

        Dim ff As GartaNia.Fundamentals.Model.HierachyItems.Organization.FileFolder = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.FileFolder)
        If ff IsNot Nothing Then
          ff.FromXml(currentElement)
        End If

        Dim fm As GartaNia.Fundamentals.Model.HierachyItems.Organization.FormFolder = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.FormFolder)
        If fm IsNot Nothing Then
          fm.FileId = GetInteger(currentElement, "fileId")
          fm.Description = GetString(currentElement, "description")
          fm.FileStatusId = GetInteger(currentElement, "fileStatusId")
          fm.ParentFileIsLocked = GetBoolean(currentElement, "parentFileIsLocked")
        End If

        Dim fd As GartaNia.Fundamentals.Model.HierachyItems.Organization.FormData = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.FormData)
        If fd IsNot Nothing Then
          fd.CustomData = GetString(currentElement, "customData")
          fd.FileId = GetInteger(currentElement, "fileId")
          fd.FormName = GetString(currentElement, "formName")
        End If

        Dim favFolder As FavouriteFolder = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.FavouriteFolder)
        If favFolder IsNot Nothing Then
          favFolder.TableId = GetInteger(currentElement, "tableId")
        End If

        Dim contactFolder As GartaNia.Fundamentals.Model.HierachyItems.Organization.Contact = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.Contact)
        If contactFolder IsNot Nothing Then
          contactFolder.SynchronizeSource = GetInteger(currentElement, "synchronizeSource")
          contactFolder.SynchronizeIdentifier = GetString(currentElement, "synchronizeIdentifier")
          contactFolder.CustomData = GetString(currentElement, "customData")
          contactFolder.TableId = GetInteger(currentElement, "tableId")
          contactFolder.ContactTypeId = GetInteger(currentElement, "contactTypeId")
          contactFolder.IconId = GetInteger(currentElement, "iconId")
          If currentElement.Attributes("isPrimary") IsNot Nothing Then
            contactFolder.IsPrimary = GetBoolean(currentElement, "isPrimary")
          End If
          If currentElement.Attributes("disabled") IsNot Nothing Then
            contactFolder.Disabled = GetBoolean(currentElement, "disabled")
          End If
        End If

        ' Email group attributes are read here inline, although ToXml writes them through
        ' EmailGroup.ToXml, so both sides must keep the same attribute names.
        Dim curEmailGroup As GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup)
        If curEmailGroup IsNot Nothing Then
          curEmailGroup.Expanded = GetBoolean(currentElement, "expanded")
          curEmailGroup.SubitemsNumber = GetInteger(currentElement, "subitemsNumber")
          curEmailGroup.DatePeriod = CType(GetInteger(currentElement, "datePeriod"), EmailGroupDatePeriod)
          curEmailGroup.StartDate = GetDate(currentElement, "startDate")
          curEmailGroup.EndDate = GetDate(currentElement, "endDate")
        End If

        Dim curConversationEmails As GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailConversationGroup = TryCast(newObject, GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailConversationGroup)
        If curConversationEmails IsNot Nothing Then
          curConversationEmails.Expanded = GetBoolean(currentElement, "expanded")
          curConversationEmails.DatePeriod = CType(GetInteger(currentElement, "datePeriod"), EmailGroupDatePeriod)
          curConversationEmails.StartDate = GetDate(currentElement, "startDate")
          curConversationEmails.EndDate = GetDate(currentElement, "endDate")
          curConversationEmails.Senders = GetString(currentElement, "senders")
          curConversationEmails.ParentEmailGroupId = GetInteger(currentElement, "parentEmailGroupId")
          curConversationEmails.ParentEmailGroupName = GetString(currentElement, "parentEmailGroupName")
          curConversationEmails.LatestEmailIdInConversation = GetInteger(currentElement, "latestEmailIdInConversation")
          curConversationEmails.EmailNumberInConversation = GetInteger(currentElement, "emailNumberInConversation")
          curConversationEmails.LatestEmailDocumentTypeId = GetInteger(currentElement, "latestEmailDocumentTypeId")
          curConversationEmails.Description = GetString(currentElement, "description")

        End If
      ElseIf TypeOf newObject Is GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item Then
        ' Taxonomy items take only alias, description and path from the element; the organization
        ' attributes and search properties above do not apply to them.
        With CType(newObject, GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
          .Alias = GetString(currentElement, "alias")
          .Description = GetString(currentElement, "description")
          .Path = GetString(currentElement, "path")
        End With
      Else
        ' Is not a model object.
      End If
      ' Returns the subtype that the tag name chose, typed as HierarchyItem, with every attribute
      ' read above already applied.
      Return newObject
    End Function

    ''' <summary>
    ''' Only version "1.0" is supported; any other version string throws NotImplementedException.
    ''' </summary>
    Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, version As String) As HierarchyItem
      Dim resultHierarchyItem As HierarchyItem
      Select Case version
        Case "1.0"
          resultHierarchyItem = FromUserFriendlyXmlVersion1_0(provider, currentElement)
        Case Else
          Throw New System.NotImplementedException("Parsing is not implemented for type """ + GetType(HierarchyItem).Name + """ in  version " + version)
      End Select
      Return resultHierarchyItem
    End Function

    ''' <summary>
    ''' Reads the same layout that ToUserFriendlyXmlVersion1_0 writes through ToXml.
    ''' </summary>
    Protected Shared Function FromUserFriendlyXmlVersion1_0(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As HierarchyItem
      Return FromXml(provider, currentElement)
    End Function

#End Region ' Methods

#Region " SubClasses "

    ''' <summary>
    ''' Holds one parsed id/type pair so LoadByIdAndTypeList can group the ids by node type.
    ''' </summary>
    Private Class LoadByIdAndTypeListNodeItem

      Public Property NodeId As Integer

      Public Property NodeType As NodeType

    End Class

#End Region ' SubClasses

  End Class

End Namespace
