Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.FileFolder
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers

    ''' <summary>
    ''' Contract for the organisation tree. It loads hierarchy items by id, parent, search, contact
    ''' and template, and it renames, deletes and moves items and checks shortcuts. The base type is
    ''' HierarchyItem, while single-item members use OrganizationItem.
    ''' </summary>
    Public MustInherit Class OrganizationHierachy
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)

#Region " Constructors "

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

        Public MustOverride Function LoadOrganizationRoot() As HierachyItems.Organization.OrganizationalUnit
        ''' <summary>
        ''' The caller passes both a summer and a winter offset in hours, plus date format, time
        ''' format and culture name as strings. None of these values is optional.
        ''' </summary>
        Public MustOverride Function LoadById(ByVal id As Integer, ByVal type As NodeType, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String, ByVal cultureName As String, ByVal isAgendaItem As Boolean) As OrganizationItem
        ''' <summary>
        ''' idList carries many ids in one string, and all of them share the single node type given.
        ''' </summary>
        Public MustOverride Function LoadByIdList(ByVal idList As String, ByVal type As NodeType, ByVal searchResultViewId As Integer, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal dateFormat As String, ByVal timeFormat As String, ByVal cultureName As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of OrganizationItem)
        ''' <summary>
        ''' VB compiles optional defaults into each call site, so changing a default here requires
        ''' every caller to be rebuilt. Positional calls bind by order, so a new parameter belongs
        ''' at the end as Optional. Paging is off by default, with pageNumber 0.
        ''' </summary>
        Public MustOverride Function LoadByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal documentViewId As Integer, ByVal fileViewId As Integer, ByVal nextNodeId As Integer, ByVal nextNodeType As NodeType,
                                                  ByVal isOffline As Boolean, ByVal logAction As Boolean, ByVal loadOnlyPublishedTemplates As Boolean, ByVal isOpenedFromFavouriteTab As Boolean, ByVal isRootForOfflineFolder As Boolean,
                                                  ByVal shortCutId As Integer, ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, ByVal cultureName As String,
                                                  Optional ByVal isImageFolder As GartaNia.Fundamentals.Model.FileFolder.FolderTypes = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Regular, Optional emailGroup As EmailGroupType = EmailGroupType.Undefined,
                                                  Optional ByVal emailGroupName As String = "", Optional ByVal loadAllEmailGroupDocuments As Boolean = False, Optional ByVal loadCustomData As Boolean = False, Optional ByVal loadItemsForEmailGroup As Boolean = False,
                                                  Optional ByVal loadEmailsWithoutEmailGroups As Boolean = False, Optional ByVal expandEmailConversation As Boolean = False, Optional ByVal emailConversationToExpand As String = "", Optional ByVal isPagingMode As Boolean = False,
                                                  Optional ByVal fillCustomColumns As Boolean = False, Optional ByVal favListFilter As FavouritesListFilter = FavouritesListFilter.All, Optional ByVal showAllDocumentsInCase As Boolean = False, Optional ByVal pageNumber As Integer = 0) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function LoadAgendaAttachmentsByParent(ByVal agendaItemId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function LoadDailyMailAttachmentsByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal isParentJournalized As Boolean) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function LoadTemplatesByTitle(ByVal searchFor As String) As GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function LoadTemplatesByTitleAndRoot(ByVal searchFor As String, ByVal rootId As Integer) As GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function LoadDocumentsByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of HierarchyItem)

        ''' <summary>
        ''' Ids and types arrive as two strings, passed as they are. Their format is set by the
        ''' implementation.
        ''' </summary>
        Public MustOverride Function LoadAttachmentsByParents(ByVal parentIds As String, ByVal parentTypes As String, ByVal explorerViewId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function LoadFilesByContactAccount(ByVal account As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function LoadHierarchyItemsForContact(ByVal contactId As Integer, ByVal partIdForFile As Integer, ByVal partIdForDocument As Integer, ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal tableId As Integer, ByVal cultureName As String) As GartaNiaObjectList(Of HierarchyItem)

        ''' <summary>
        ''' These are Subs, so any result reaches the caller only through the item passed in or
        ''' through other state.
        ''' </summary>
        Public MustOverride Sub Reload(ByVal hierachyItem As OrganizationItem)
        Public MustOverride Sub ReloadChildren(ByVal hierachyItem As OrganizationItem)
        Public MustOverride Sub Delete(ByVal hierachyItem As OrganizationItem)

        ''' <summary>
        ''' Only these nine item and destination pairings are declared, and the overload is picked
        ''' from the argument types. Any other pairing, such as a document into an organisational
        ''' unit, has no overload.
        ''' </summary>
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.OrganizationalUnit, ByVal destination As HierachyItems.Organization.OrganizationalUnit)
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.OrganizationalUnitFolder, ByVal destination As HierachyItems.Organization.OrganizationalUnit)
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.OrganizationalUnitFolder, ByVal destination As HierachyItems.Organization.OrganizationalUnitFolder)

        ''' <summary>
        ''' File-level moves: a file into a file, and a file folder into a file or another file
        ''' folder.
        ''' </summary>
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.File, ByVal destination As HierachyItems.Organization.File)
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.FileFolder, ByVal destination As HierachyItems.Organization.File)
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.FileFolder, ByVal destination As HierachyItems.Organization.FileFolder)

        ''' <summary>
        ''' A document can move into a file, a file folder or another document, and nothing else.
        ''' </summary>
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.Document, ByVal destination As HierachyItems.Organization.File)
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.Document, ByVal destination As HierachyItems.Organization.FileFolder)
        Public MustOverride Sub Move(ByVal item As HierachyItems.Organization.Document, ByVal destination As HierachyItems.Organization.Document)

        Public MustOverride Function LoadByItemId(ByVal itemId As Integer) As GartaNiaObjectList(Of HierarchyItem)
        ''' <summary>
        ''' Each item kind gets its own id string alongside the Search object.
        ''' </summary>
        Public MustOverride Function PerformSearch(ByVal search As Model.Search, ByVal cultureName As String, documentIdString As String, fileIdString As String, fileFolderIdString As String, ouFolderIDString As String) As GartaNiaObjectList(Of HierarchyItem)
        Public MustOverride Function LoadDocumentsByMailListTypeId(ByVal mailListTypeId As Integer, ByVal dateFrom As Date, ByVal dateTo As Date) As GartaNiaObjectList(Of HierarchyItem)

        ''' <summary>
        ''' Renames by id and node type, without a loaded item.
        ''' </summary>
        Public MustOverride Sub SaveName(ByVal itemId As Integer, ByVal itemType As NodeType, ByVal newName As String)
        Public MustOverride Function LoadFavouriteTemplates(ByVal loadOnlyPublishedTemplates As Boolean, ByVal loadOnlyDocx As Boolean) As GartaNiaObjectList(Of HierarchyItem)
        Public MustOverride Function LoadFavouritePhraseLibraryTemplates() As GartaNiaObjectList(Of HierarchyItem)
        Public MustOverride Function LoadTemplatesByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal loadOnlyPublishedTemplates As Boolean, ByVal loadOnlyDocx As Boolean) As GartaNiaObjectList(Of HierarchyItem)
        Public MustOverride Function LoadAllAgendaTemplates() As GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function ShortcutExists(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal objectId As Integer, ByVal objectType As NodeType) As Boolean
        Public MustOverride Function LoadShortcutLocations(ByVal objectId As Integer, ByVal objectType As NodeType) As GartaNiaObjectList(Of HierarchyItem)
        ''' <summary>
        ''' Returns a count rather than a Boolean.
        ''' </summary>
        Public MustOverride Function LoadDuplicateDocumentNamesCountByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal nameToCheck As String, ByVal extension As String) As Integer
        ''' <summary>
        ''' Takes a single localOffsetHours, unlike the summer and winter pair used by the other
        ''' loads.
        ''' </summary>
        Public MustOverride Function LoadSharedToOneDriveDocuments(ByVal dateFormat As String, ByVal timeFormat As String, ByVal localOffsetHours As Integer, ByVal cultureName As String) As GartaNiaObjectList(Of HierarchyItem)

        Public MustOverride Function ApplyProperties(ByVal id As Integer, ByVal tableId As TableId, ByVal applyPropertiesAction As String) As String
        ''' <summary>
        ''' Uses OrganizationItem's factory, with the result typed as HierarchyItem to match the
        ''' base's type argument.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As HierarchyItem
            Return HierachyItems.Organization.OrganizationItem.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
