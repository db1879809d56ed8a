' Declares the contract through which client code reaches the main explorer window: its explorers
' and trees, ribbon buttons and tabs, the document area, search, address book, task, template,
' agenda and OneDrive commands, and several cached lookup lists. Code that holds an
' IExplorerManager reference compiles only against these signatures, so one implementing class
' must supply every method, property and the event declared here. The interface enforces no shared
' state or call order; pairs such as lock and unlock, or clear and reload of a cache, rely on the
' implementation to be consistent. Defaults of the Optional parameters declared here are the
' values used by every call made through this interface.
Imports System.Collections.Generic

Namespace ClientInterfaces
    ''' <summary>
    ''' Defines methods to manage interaction between client objects and GUI resources.
    ''' </summary>
    Public Interface IExplorerManager
        ''' <summary>
        ''' A predicate over a single Control, nested in the interface so FindOnDocumentArea can
        ''' name it as its parameter type; a caller passes AddressOf a Boolean function that returns
        ''' True for the kind of control it is searching for, together with the name to match.
        ''' </summary>
        Delegate Function IsOfExpectedType(ByVal control As Control) As Boolean

        ''' <summary>
        ''' Returns ids as a generic List(Of Integer), so callers get a mutable list and may get an
        ''' empty one; nothing in the signature promises the ids are unique or ordered.
        ''' </summary>
        Function AB_GetSelectedUsersIds() As List(Of Integer)
        ''' <summary>
        ''' Overloaded with the next line: the compiler picks this version when the argument is a
        ''' Contact model object and the next one when it is an Integer id, so the choice is fixed
        ''' at compile time.
        ''' </summary>
        Sub AB_LocateContact(contact As Gartania.Fundamentals.Model.AddressBook.Contact)
        Sub AB_LocateContact(contactId As Integer)
        Sub AB_LocateUser(userId As Integer)
        Sub AB_RemoveExplorerItem(id As Integer)
        Sub AB_SelectExplorerItem(id As Integer)
        ''' <summary>
        ''' Paired with UpdateViewForAllAbExplorers below: this reads the current address book view
        ''' type, while that one applies a new setting value to every address book explorer, with
        ''' refreshGrid deciding whether grids are also refreshed.
        ''' </summary>
        Function GetAbExplorerViewtype() As GartaNia.Fundamentals.Enums.AB_ExplorerViewType
        Sub UpdateViewForAllAbExplorers(newValue As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew, refreshGrid As Boolean)
        ''' <summary>
        ''' Unlike the next member this takes no contact type id and returns Bitmap rather than
        ''' Image; because Bitmap derives from Image, its result can go wherever an Image is
        ''' expected, but not the other way round without a cast.
        ''' </summary>
        Function ABGetDefaultImageByContactTypeIdAndTableId(tableId As Gartania.Fundamentals.Enums.TableId, resolution As GartaNia.Fundamentals.Enums.ImageResolution) As Bitmap
        Function ABGetImageByContactTypeIdAndTableId(contactTypeId As Integer, tableId As Gartania.Fundamentals.Enums.TableId, resolution As GartaNia.Fundamentals.Enums.ImageResolution) As Image
        Function ABGetSearchResultNode(pSearchArguments As GartaNia.Client.UserInterface.Contact.SearchArguments) As DevComponents.AdvTree.Node
        Function TemplateGetSearchResultNode(pSearchArguments As GartaNia.Client.UserInterface.Forms.TemplateSearchArguments) As DevComponents.AdvTree.Node
        ''' <summary>
        ''' Shaped as an event handler yet exposed publicly, so other code can invoke it directly by
        ''' passing any sender and an EventArgs instance, as well as wiring it to a button's Click
        ''' event.
        ''' </summary>
        Sub ABRefreshButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ReadOnly Property OneDriveExplorer As GartaNia.Client.UserInterface.OneDrive.OneDriveExplorer
        Sub OneDriveDocument_LocateInGartaNia()
        Sub EnableViewBarByCondition()
        ''' <summary>
        ''' Overloaded with the next line; calls that give no Job argument bind here, and a call
        ''' that does give one binds to the three-argument version.
        ''' </summary>
        Sub ActivateSearchPanel(node As Fundamentals.Model.Nodes.NodeBase, openInSearchTab As Boolean)
        Sub ActivateSearchPanel(node As Fundamentals.Model.Nodes.NodeBase, job As Fundamentals.Enums.Job, openInSearchTab As Boolean)

        Sub AddExplorerToDocumentArea(ByVal control As Control)
        ''' <summary>
        ''' A writable Boolean that any holder of the interface can set; what reads it and when is
        ''' decided by the implementation.
        ''' </summary>
        Property ForceClose() As Boolean
        Property AddressBookPreferences() As Fundamentals.Model.Preferences.AddressBookUserPreferences
        Property AdministrationExplorer() As GartaNia.Client.UserInterface.Forms.AdministrationExplorer
        ReadOnly Property AlertExplorer() As GartaNia.Client.UserInterface.Alert.AlertExplorer
        ReadOnly Property NotificationExplorer() As GartaNia.Client.UserInterface.Task.NotificationExplorer
        Property AllSearches() As GartaNia.Client.UserInterface.Search.ListAllSearchesControl
        ''' <summary>
        ''' The answer comes back as the message box form's Jobs enum rather than a DialogResult, so
        ''' callers branch on that enum's members.
        ''' </summary>
        Function AskUserToShowDocument(documentExtension As String) As GartaNia.UserInterface.Forms.MsgBoxForm.Jobs
        Function CanDeleteOUItem(OUItem As GartaNia.Client.UserInterface.OU.OUItem) As Boolean
        Function CanViewPropertiesOfItem(ouitem As GartaNia.Client.UserInterface.OU.OUItem) As Boolean
        ''' <summary>
        ''' Read-only, so callers cannot replace the list, but they still hold a reference to the
        ''' same list object; ClearCasheDocumentTypeListWithMailList is the member through which the
        ''' cache is reset.
        ''' </summary>
        ReadOnly Property CasheDocumentTypeListWithMailList() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
        Function CheckIfThereAreMandatoryFieldsAndFillLists(ByVal documentTypeId As Integer) As Boolean
        Sub CheckRibbon()
        Sub CheckRibbon_AB()
        Sub CheckRibbonButtons(ByVal sender As Object, ByVal OUitem As OU.OUItem, ByVal node As DevComponents.AdvTree.Node)
        Sub CheckSynchronizeButton()
        Sub ClearCasheDocumentTypeListWithMailList()
        Sub ClearCacheDocumentFlowTypeList()
        Sub ClearCacheDocumentFlowResponseTypeList()
        Sub ClearCasheTaskList() 'TT#1713
        ''' <summary>
        ''' Writable property whose dictionary maps a DependenceEntry to a Boolean, while
        ''' GroupDependenceList and LetterMailingListDependenceList map the same key type to a
        ''' UseStatus; callers must not assume the three share a value type.
        ''' </summary>
        Property ContactDependenceList() As Generic.Dictionary(Of Fundamentals.Structures.DependenceEntry, Boolean)
        Property ContactGroupExplorer() As ContactGroupExplorer
        Property ContactTree() As GartaniaTreeView.ContactTypeTreeView
        ''' <summary>
        ''' Calls through this interface that omit row pass -1, because VB takes the default from
        ''' the declaration the call is compiled against, not from the implementing method; the same
        ''' applies to the next line.
        ''' </summary>
        Function ConvertStartUpDocumentToOUItem(Optional ByVal row As Integer = -1) As GartaNia.Client.UserInterface.OU.OUItem
        Function ConvertStartUpFileToOUItem(Optional ByVal row As Integer = -1) As GartaNia.Client.UserInterface.OU.OUItem
        Property CopyCutPasteNotifyIcon() As System.Windows.Forms.NotifyIcon
        Property GartaNiaNotifyIcon() As Gartania.Client.UserInterface.Forms.GartaNiaNotifyIcon
        ''' <summary>
        ''' Takes an ExecutingManager and returns the TaskExplorer, so a caller receives an explorer
        ''' from one call; the next line follows the same pattern for the NotificationExplorer.
        ''' </summary>
        Function CreateTaskExplorerIfNotExists(refreshTaskExplorerManager As GartaNia.Client.UserInterface.General.ExecutingManager) As GartaNia.Client.UserInterface.Task.TaskExplorer
        Function CreateNotificationExplorerIfNotExists(refreshNotificationExplorerManager As GartaNia.Client.UserInterface.General.ExecutingManager) As GartaNia.Client.UserInterface.Task.NotificationExplorer
        Sub SetRefreshTaskListManager(refreshTaskExplorerManager As GartaNia.Client.UserInterface.General.ExecutingManager)
        Function ShowVersionButtonItemViewGetCurrent() As GartaNia.Client.UserInterface.Forms.ShowVersionButtonItemView
        Sub OrganizationEditRibbonBarRecalcLayout(showVersionButtonItemViewStart As GartaNia.Client.UserInterface.Forms.ShowVersionButtonItemView, showVersionButtonItemViewEnd As GartaNia.Client.UserInterface.Forms.ShowVersionButtonItemView)
        Property IgnoreCheckRibbonButtons() As Boolean
        Property CurrentContactGroupExplorer() As ContactGroupExplorer
        Property CurrentExplorer() As GartaNia.Client.UserInterface.BaseClasses.ExplorerBase
        ReadOnly Property CurrentOUTreeExplorer() As GartaNia.Client.UserInterface.OU.OUTreeExplorer
        ReadOnly Property CurrentHierarchyItemExplorer() As GartaNia.Client.UserInterface.HierarchyItemExplorer
        Property CurrentTaskList() As GartaNia.Client.UserInterface.Task.TaskExplorer
        Property CurrentNotificationFolderExplorer() As GartaNia.Client.UserInterface.Task.NotificationFolderExplorer
        ''' <summary>
        ''' The document-related methods from here to Document_ShowActiveVersion take an OUItem, and
        ''' all but the last also take the explorer it was acted on from; the three functions return
        ''' a DialogResult the caller can check.
        ''' </summary>
        Sub Document_AskAction(ByVal OUItem As OU.OUItem, ByVal explorer As BaseClasses.ExplorerBase)
        Function Document_CheckOut(ByVal OUItem As OU.OUItem, ByVal tree As GartaniaTreeView.GartaniaTreeView, ByVal explorer As BaseClasses.ExplorerBase) As System.Windows.Forms.DialogResult
        Function Document_ShowSpecVersion(ByVal OUItem As OU.OUItem, ByVal showDocumentTypeVersion As GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion, ByVal explorer As BaseClasses.ExplorerBase) As System.Windows.Forms.DialogResult
        Function Document_ShowActiveVersion(ByVal OUItem As OU.OUItem) As System.Windows.Forms.DialogResult
        Function OpenPropertiesAllowed() As Boolean
        ''' <summary>
        ''' Omitting permission passes Nothing, so an implementation must handle a missing
        ''' permission object when the caller does not supply one.
        ''' </summary>
        Function CanEditPropertiesOfItem(ByVal ouItem As OU.OUItem, Optional permission As GartaNia.Client.ClientObjects.Permission = Nothing) As Boolean
        Function DeleteAllowed() As Boolean
        Sub EditSearchCriteria(criteria As Gartania.Fundamentals.Model.SearchCriteria)
        ''' <summary>
        ''' Overloaded by the type of the first argument: a SearchCriteria object binds here and an
        ''' Integer id binds to the next line; both take the same flag for loading filters from the
        ''' last preference.
        ''' </summary>
        Sub ExecuteSearchBySearchCriteria(ByVal criteria As Fundamentals.Model.SearchCriteria, ByVal loadFiltersFromLastPreference As Boolean)
        Sub ExecuteSearchBySearchCriteria(ByVal searchCriteriaId As Integer, ByVal loadFiltersFromLastPreference As Boolean)
        Function ExistsOpenModalForm() As Boolean
        Property FavouriteTabsHolder() As GartaNia.Client.UserInterface.Favourite.FavouriteTabsHolder
        Sub FavouriteTabsHolder_TaskList_GridSelectionChanged()
        Function FindDocumentAdministration(ByVal controlName As String) As Control
        ''' <summary>
        ''' The first parameter's name matches the nested delegate type, so inside an implementation
        ''' that name refers to the parameter; call it as IsOfExpectedType(control) to test each
        ''' candidate control.
        ''' </summary>
        Function FindOnDocumentArea(ByVal IsOfExpectedType As GartaNia.Client.ClientInterfaces.IExplorerManager.IsOfExpectedType, ByVal name As String) As Control
        Function GetABDeleteButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Function GetDeleteButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Function GetDocumentAreaTableLayoutPanel() As TableLayoutPanel
        Function GetDocumentMailListSearchFilter() As GartaNia.Client.UserInterface.MailList.DocumentMailListSearchFilter
        Function GetGartaniaExplorerForm() As Form
        Function GetGartaniaMainRibbon() As DevComponents.DotNetBar.RibbonControl
        Function GetFirstPageButton() As Gartania.Client.GartaNiaRibbonButton
        Function GetForm(name As String) As Form
        Function GetJournalCreateButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Function GetJournalDeleteButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Function GetJournalEditButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Function GetJournalMoveButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Function GetJournalRibbonTabItem() As DevComponents.DotNetBar.RibbonTabItem
        Function GetLastPageButton() As Gartania.Client.GartaNiaRibbonButton
        Function GetNextPageButton() As Gartania.Client.GartaNiaRibbonButton
        Function GetOrganisationTab() As DevComponents.DotNetBar.RibbonTabItem
        Function GetOrganizationButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Function GetPageComboBox() As DevComponents.DotNetBar.ComboBoxItem
        Function GetPreviousPageButton() As Gartania.Client.GartaNiaRibbonButton
        Function GetPropertiesButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Sub PropertiesButtonPerformAction()
        Function IsTaxonomyExplorerSelected() As Boolean
        Function IsTaskExplorerSelected() As Boolean
        Function IsSearchPanelSelected() As Boolean
        Function IsAddressBookPanelSelected() As Boolean
        Function GetSearchButtonItem() As Gartania.Client.GartaNiaRibbonButton
        ''' <summary>
        ''' The onlyUniqueItems flag has no default, so every caller must state whether duplicates
        ''' are wanted in the returned ContactItemList.
        ''' </summary>
        Function GetSelectedContacts(onlyUniqueItems As Boolean) As GartaNia.Client.UserInterface.Contact.ContactItemList
        Function GetSelectedItem(ByVal explorer As BaseClasses.ExplorerBase) As Object
        Function GetSelectedNodes(ByVal explorer As BaseClasses.ExplorerBase) As List(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Function GetSelectedOUItems() As List(Of GartaNia.Client.UserInterface.OU.OUItem)
        Function GetTaskButtonItem() As Gartania.Client.GartaNiaRibbonButton
        Function GetTaskTabItem() As DevComponents.DotNetBar.RibbonTabItem
        ''' <summary>
        ''' Read-only only stops callers from replacing the dictionary; through the returned
        ''' reference they can still add, remove or change entries.
        ''' </summary>
        ReadOnly Property GroupDependenceList() As Generic.Dictionary(Of Gartania.Fundamentals.Structures.DependenceEntry, Fundamentals.Enums.UseStatus)
        Function HasABPermission(ByVal generalFunction As Gartania.Fundamentals.Enums.Function) As Boolean
        Sub HideExplorerInDocumentArea(ByVal currentControl As Control)
        Sub HideSearch()
        Property IsBigFontUsed() As Boolean
        Function IsOUExplorerSelected() As Boolean
        ''' <summary>
        ''' isShortCutTheSame defaults to False for calls through this interface; the list parameter
        ''' is passed ByVal, but the list object itself is shared, so an implementation could still
        ''' change its items.
        ''' </summary>
        Function IsSelectionHomogeneous(SelectedOUItems As List(Of OU.OUItem), Optional isShortCutTheSame As Boolean = False) As Boolean
        Function IsUserAllowedDeleteSelectedContacts(selectedContactItemList As Gartania.Client.UserInterface.Contact.ContactItemList) As Boolean
        Sub JournalRefreshButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Property JournalTree() As GartaniaTreeView.JournalTree
        Property JournalTreeExplorer() As HierarchyItemExplorer
        Sub OpenSettingExplorer(needLocateSettingId As Fundamentals.Model.Setting.SettingEnum)
        Property LetterMailingListDependenceList() As Generic.Dictionary(Of Fundamentals.Structures.DependenceEntry, Fundamentals.Enums.UseStatus)
        ReadOnly Property License() As GartaNia.Fundamentals.Model.License.License
        Property ListSearchResults() As GartaNia.Client.UserInterface.OU.OUTreeExplorer
        Sub ListSearchResults_UpdateItem(explorer As GartaNia.Client.UserInterface.OU.OUTreeExplorer)
        Sub LocateFileSearchResultItem(fileId As Integer)
        ''' <summary>
        ''' Overloads chosen at compile time by the generic type argument of nodeList: a list of
        ''' NodeBase binds here and returns a Boolean, while a list of PathElement binds to the next
        ''' line, which returns nothing.
        ''' </summary>
        Overloads Function LocateGridItem(id As Integer, type As GartaNia.Fundamentals.Enums.NodeType, nodeList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase), Optional preserveExistingSelection As Boolean = False, Optional ByVal needSetFirstDisplayedScrollingRowIndex As Integer = -1) As Boolean
        Overloads Sub LocateGridItem(id As Integer, type As GartaNia.Fundamentals.Enums.NodeType, nodeList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.PathElement), Optional selectMultiple As Boolean = False) 'TT#2164 changed from private to public
        ''' <summary>
        ''' Same parameters as the PathElement overload above plus an optional OUTreeExplorer;
        ''' omitting it passes Nothing, so the explorer is only known to the implementation when a
        ''' caller supplies one.
        ''' </summary>
        Overloads Sub LocateGridItemByExplorer(id As Integer, type As GartaNia.Fundamentals.Enums.NodeType, nodeList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.PathElement), Optional selectMultiple As Boolean = False, Optional explorer As GartaNia.Client.UserInterface.OU.OUTreeExplorer = Nothing)
        Property LocateInOUInProgress() As Boolean
        ''' <summary>
        ''' locatePrameters defaults to Nothing, while locateObjectnWirtualNodeIfPathNotExist and
        ''' parentForm must always be given, so callers decide both the fallback behaviour and the
        ''' owning form.
        ''' </summary>
        Sub LocateOUItem(itemId As Integer, itemNodeType As GartaNia.Fundamentals.Enums.NodeType, locateObjectnWirtualNodeIfPathNotExist As Boolean, parentForm As Form, Optional locatePrameters As Gartania.Client.ActionParameters.LocateParameters = Nothing) 'TT#1972
        ''' <summary>
        ''' For calls through this interface the defaults are dependWithType True,
        ''' needSetFirstDisplayedScrollingRowIndex -1 and locateObjectnWirtualNodeIfPathNotExist
        ''' False; the Boolean result reports the outcome to the caller.
        ''' </summary>
        Function LocateItem(nodeType As Gartania.Fundamentals.Enums.NodeType, id As Integer, Optional dependWithType As Boolean = True, Optional ByVal needSetFirstDisplayedScrollingRowIndex As Integer = -1, Optional locateObjectnWirtualNodeIfPathNotExist As Boolean = False) As Boolean
        Function LocateFileShortcut(nodeType As Gartania.Fundamentals.Enums.NodeType, id As Integer, fileShortcutParentId As Integer, fielShortcutParentType As Gartania.Fundamentals.Enums.NodeType) As Boolean
        ''' <summary>
        ''' Takes a non-generic ArrayList, whose elements are typed Object, so nothing at compile
        ''' time checks what the list holds; implementations must cast each element themselves.
        ''' </summary>
        Sub LocateMultipleItems(ByVal nodeType As Fundamentals.Enums.NodeType, ByVal IDs As System.Collections.ArrayList)
        Sub LocateMediaItem(id As Integer, type As Fundamentals.Enums.NodeType, Optional selectMultiple As Boolean = False)
        Sub LocateTaskItem(notificationId As Integer)
        Sub MailList_SetNeedForceRefreshGrid(needForceRefreshGrid As Boolean)
        Sub MailListType_ResetSelectionInComboBox()
        ''' <summary>
        ''' Returns the selected id as the function result and hands the type name back through the
        ''' ByRef parameter, so the caller must pass a variable, not a constant or expression, to
        ''' receive the name.
        ''' </summary>
        Function MailListType_GetSelectedMailListTypeId(ByRef mailListTypeName As String) As Integer  'TT#1718
        Sub MailListType_SetMailListTypeId(mailListTypeId As Integer)
        Sub MetaFormsExplorer_CheckRibbonForSelectedFieldNode()
        Function MetaFormsExplorer_GetNewUserDesignButtonItem() As DevComponents.DotNetBar.ButtonItem
        Sub MetaFormsExplorer_SelectGridItem(ItemId As Integer)
        Sub MetaFormsExplorer_ShowList(ByVal treeType As Fundamentals.Enums.TreeType, ByVal oNode As DevComponents.AdvTree.Node)

        ReadOnly Property NumberOfMRU() As Integer
        ReadOnly Property OfficeDocumentSleep() As Integer
        ''' <summary>
        ''' controlName and controlLabel are ByRef, so an implementation may replace the strings and
        ''' the caller's variables then hold the new values; the same holds for the two methods that
        ''' follow. form defaults to Nothing.
        ''' </summary>
        Function OpenDocument(ByRef controlName As String, ByVal innerControl As BaseClasses.DocumentBase, ByRef controlLabel As String, Optional form As Form = Nothing) As System.Windows.Forms.DialogResult
        Sub OpenDocumentAdministration(ByRef controlName As String, ByVal innerControl As System.Windows.Forms.Control, ByRef controlLabel As String)
        Function OpenGartaniaObjectDocument(ByRef controlName As String, ByVal innerControl As BaseClasses.GartaNiaObjectDocumentBase, ByRef controlLabel As String, Optional form As Form = Nothing) As System.Windows.Forms.DialogResult
        Property OpenForms() As FormCollection
        Property OUItem() As GartaNia.Client.UserInterface.OU.OUItem
        Sub OUItem_Document_DoubleClick(document As OU.OUItem, documentDoubleClickAction As Gartania.Fundamentals.Model.Setting.SettingDropDownItemNew, explorer As BaseClasses.ExplorerBase)
        Property OUTree() As GartaniaTreeView.OU
        Property MediaExplorer As GartaNia.Client.UserInterface.MediaExplorer
        ReadOnly Property MediaExplorerIsActive As Boolean
        ''' <summary>
        ''' A parameterized read-only property, read as UseExplorerListView(True) or
        ''' UseExplorerListView(False); because it is ReadOnly, its value is changed only through
        ''' SetUseExplorerListViewValue and reloaded through ForceReloadExplorerListViewValue.
        ''' </summary>
        ReadOnly Property UseExplorerListView(customExplorerViewSupported As Boolean) As Boolean
        Sub SetUseExplorerListViewValue(newValue As Boolean)
        Sub ForceReloadExplorerListViewValue()
        Sub SaveExplorerView(ByVal newValue As Fundamentals.Model.Setting.SettingDropDownItemNew)
        ''' <summary>
        ''' Stores newValue as its integer text under the client setting type. It is persisted only
        ''' when ApplicationTypeWork is GartaniaClient.
        ''' </summary>
        Sub SaveUserPreference(ByVal setting As Fundamentals.Model.Setting.SettingEnum, ByVal newValue As Fundamentals.Model.Setting.SettingDropDownItemNew)
        Sub UpdateExplorersView()
        Sub UpdateListOfDocumentFormats()
        Sub PlacePathSelectorAndViewBar()
        ''' <summary>
        ''' fixButtonSize defaults to True for calls through this interface; the other three flags
        ''' must always be passed explicitly.
        ''' </summary>
        Sub RecalcRibbonPanel(ByVal ribbonPanel As DevComponents.DotNetBar.RibbonPanel, ByVal ribbonBarToCollapce As DevComponents.DotNetBar.RibbonBar, ByVal setMinimumSize As Boolean, ByVal expandRibbonAnyway As Boolean, Optional ByVal fixButtonSize As Boolean = True)
        ''' <summary>
        ''' The first parameter is the CurrentTypeNode type nested in ContactTypeTreeView;
        ''' respondToSelect defaults to True when omitted.
        ''' </summary>
        Sub RefreshABTree(ByVal currentTypeNode As GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode, Optional respondToSelect As Boolean = True)
        Sub RefreshContactExplorer(ByVal oNode As DevComponents.AdvTree.Node, ByVal needReloadLetters As Boolean, ByVal needSetCurrentChar As String)
        Sub RefreshContactExplorerChildren()
        Sub RefreshGartaniaExplorerForm()
        Sub RefreshGartaniaExplorerGrid()
        Sub RefreshJournalTreeGrid(ByVal oNode As DevComponents.AdvTree.Node)
        ''' <summary>
        ''' forceReloadFromServer defaults to True, so a caller that omits it gets a server reload
        ''' request and must pass False explicitly to avoid it.
        ''' </summary>
        Sub RefreshOUGrid(ByVal oNode As DevComponents.AdvTree.Node, ByVal cloneProvider As Boolean, Optional forceReloadFromServer As Boolean = True)
        Sub RefreshTemplateGrid(ByVal oNode As DevComponents.AdvTree.Node)
        Sub RefreshViews()
        Sub RemoveSearchCriteria(criteria As Gartania.Fundamentals.Model.SearchCriteria)
        Sub Search_LoadComboBoxes(searchPreferences As GartaNia.Fundamentals.Model.Preferences.SearchUserPreferences, search As GartaNia.Fundamentals.Model.Search)
        Property SearchFilterControl() As GartaNia.Client.UserInterface.Search.SearchFilterFlowControl
        Property SearchResultViewId() As Integer
        Property SelectedControl() As GartaNia.Client.GartaNiaRibbonButton
        Sub SelectOUGridItem(ItemId As Integer, needScroll As Boolean)
        Function SelectOUGridItemInExplorer(itemId As Integer, itemNodeType As GartaNia.Fundamentals.Enums.NodeType, needScroll As Boolean, identifier As String) As Boolean
        ''' <summary>
        ''' scrollToSelectedObject defaults to False, so calls that omit it do not ask for
        ''' scrolling.
        ''' </summary>
        Sub SelectOUItems(ByVal items As List(Of OU.OUItem), Optional scrollToSelectedObject As Boolean = False)
        ''' <summary>
        ''' The index is a position in the sort combo box, whose order Search_LoadComboBoxes
        ''' follows: 0 for Relevance; 1 to 8 for title, last edited by, last edited and size, each ascending then descending; 9 for Custom.
        ''' </summary>
        Function SelectSortingBySelectedIndex(index As Integer) As GartaNia.Fundamentals.Enums.SearchSorting
        Sub SetABRibbonIcons(ByVal contactType As GartaNia.Fundamentals.Model.Nodes.ContactTypeItemNode)
        Sub SetContactTypeNodeByContactTypeId(contactTypeId As Integer)
        Sub SetContactTypeNodeBySearchArguments(ByVal serchArguments As GartaNia.Client.UserInterface.Contact.SearchArguments)
        Sub SetCurrentFile(ByVal file As Fundamentals.Model.File)
        Sub SetCurrentPermission(ByVal node As GartaNia.Fundamentals.Model.Nodes.NodeBase, ByVal permission As Gartania.Fundamentals.Model.Permission.PermissionHashTable)
        Sub SetLetterMailingListNodeById(ByVal id As Integer)
        Sub SetUserGroupNodeById(ByVal id As Integer)
        Sub SetLocalGroupNodeById(ByVal id As Integer)
        Sub SetADGroupNodeById(ByVal id As Integer)
        Sub SetEntraIdGroupNodeById(ByVal id As Integer)
        Sub ShowCheckInDialog(document As Gartania.Fundamentals.Model.Document)
        Sub ShowSigningFormDialog(document As Gartania.Fundamentals.Model.Document)


        Sub ShowHelp() 'TT#1749
        ''' <summary>
        ''' The parameter name Alias is a VB keyword, so it is escaped in square brackets; callers
        ''' using a named argument must write it the same way. The overload on the previous line
        ''' takes no alias.
        ''' </summary>
        Sub ShowHelp(ByVal [alias] As String) 'TT#1749
        Sub ShowParentFileControl(ByVal sender As Object, sourceOfCallTheMethod As GartaNia.Fundamentals.Enums.SourceOfCallTheMethod)
        Property StartUpPage() As Client.UserInterface.StartUp.StartUpPage
        ''' <summary>
        ''' Read-only, so callers can only query this flag; any change to it happens inside the
        ''' implementation.
        ''' </summary>
        ReadOnly Property SupportCache() As Boolean
        Property TaskList() As GartaNia.Client.UserInterface.Task.TaskExplorer
        Property TaskListTree() As GartaniaTreeView.TaskListTree
        Property TaskPreferences() As GartaNia.Fundamentals.Model.Preferences.TaskUserPreferences
        Property TemplateExplorer() As UserInterface.Forms.TemplateExplorerForm
        ReadOnly Property TemplateTree() As GartaniaTreeView.Template
        ReadOnly Property MetaFormsExplorer() As Form
        Sub UpdateABPermission(ByVal RecordId As Integer)
        Sub UpdateOuTreeNode(ByVal nodeBase As GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Sub UpdateTemplateTreeNode(ByVal nodeBase As GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Property AreEventsAllowedInSearch() As Boolean
        Sub UpdateDestinationNodeAfterDocumentMove(ByVal destinationNode As Fundamentals.Model.Nodes.NodeBase)
        Property PreviousState() As Integer
        Function MainNavigationPaneGetVisibleButtons() As GartaNia.Client.CommonFunctions.VisibleButtons
        ReadOnly Property OUTreeExplorer() As GartaNia.Client.UserInterface.OU.OUTreeExplorer
        ReadOnly Property SearchResults() As GartaNia.Client.UserInterface.Search.SearchResults
        ReadOnly Property DailyMailExplorer() As GartaNia.Client.UserInterface.OU.DailyMailExplorer
        ReadOnly Property AgendaTree() As GartaNia.Client.UI.GartaniaTreeView.AgendaTree
        Property AgendaExplorer() As GartaNia.Client.UserInterface.AgendaExplorer
        ReadOnly Property IsAgendaExplorerActive() As Boolean
        ReadOnly Property QuickSearchTextBoxIsFocused() As Boolean
        Property LastSearch As Fundamentals.Model.Search

        Sub AB_LocateContactTypeNode(ByVal contactTypeId As Integer)
        Sub AB_ShowAll()
        Sub AB_LocateShortcut(ByVal contactId As Integer)
        Sub ExecuteABSearch(ByVal searchFilterControl As GartaNia.Client.UserInterface.Search.SearchFilterFlowControlBase, ByVal e As GartaNia.Client.UserInterface.Search.SearchEventArgs, ByVal saveSearchUserPreferences As Boolean)
        Sub ExecuteABSearchBySearchCriteria(ByVal searchCriteriaId As Integer)
        ''' <summary>
        ''' All six parameters are required, including the RunningProcess for progress and the
        ''' parent form, so every caller must provide them even when it has no progress to report.
        ''' </summary>
        Sub LocateTemplate(ByVal document As Gartania.Fundamentals.Model.Document, ByVal calledFromLoggingForm As Boolean, ByVal doNotCreateNewTemplateExploreForm As Boolean, ByVal progress As Gartania.Client.App.RunningProcess, ByVal showEmptyFolderIfNotPermissionsToViewTemplates As Boolean, ByVal parentForm As Form)
        Sub ClearGlobalMenuCache()
        Sub UserDefinedOrgButtonItemClearTag()
        ReadOnly Property FormDesignerTree() As GartaNia.Client.UI.GartaniaTreeView.Forms
        Sub SelectSearchResultViewItem(ByVal explorerViewId As Integer)
        Sub SupressSearchOnSearchCriteriaTypeChange(ByVal value As Boolean)
        ''' <summary>
        ''' TreeViewIndent is a plain read-write property, while
        ''' TreeViewIndentSynchronizeWithSettings and the NotifyTreeViewIndentChanged event sit
        ''' beside it; the interface itself does not tie setting the property to raising the event.
        ''' </summary>
        Property TreeViewIndent() As Integer
        Sub TreeViewIndentSynchronizeWithSettings()
        ''' <summary>
        ''' Consumers attach with AddHandler on an IExplorerManager reference; only the implementing
        ''' class, which declares a matching event with Implements, can raise it.
        ''' </summary>
        Event NotifyTreeViewIndentChanged(ByVal sender As Object, ByVal e As GartaNia.Client.UI.GartaniaTreeView.TreeViewIndentChangesArguments)
        Sub QuickSearchShowMsgDocumentDeleted(ByVal document As Fundamentals.Model.Document, ByVal progress As GartaNia.Client.App.RunningProcess)
        ''' <summary>
        ''' The Remove and Restore members below come in pairs for the delete and quick search
        ''' shortcuts; keeping each Remove matched by a later Restore is left to callers.
        ''' </summary>
        Sub RemoveDelShortcutFromRibbon()
        Sub RestoreDelShortcutToRibbon()
        Sub RemoveQSearchShortcutFromRibbon()
        Sub RestoreQSearchShortcutToRibbon()
        Sub DisableViewButtons()
        Sub EnableViewButtons()
        Sub ReloadAndUpdateAlertsInfo()
        Sub FollowAlert(alert As Fundamentals.Model.Alert.Alert)
        ''' <summary>
        ''' Takes the sort property as a string and the direction as ListSortDirection, so a
        ''' misspelled property name is not caught at compile time; the next line has the same shape
        ''' for media sorting.
        ''' </summary>
        Sub UpdateImageSortingButtons(sortProperty As String, sortDirection As System.ComponentModel.ListSortDirection)
        Sub UpdateMediaSortingButtons(sortProperty As String, sortDirection As System.ComponentModel.ListSortDirection)

        Sub ActivateOrganizationTab()
        Sub ActivateMediaTab()
        Sub RefreshMailList()
        Sub ActivateDigitalPostTab()
        Sub SelectShipment(id As Integer)
        ''' <summary>
        ''' These OneDrive handlers return Task, so a caller can Await them to learn when the work
        ''' completes and to receive any exception it raised.
        ''' </summary>
        Function SendToOneDriveButtonItem_Click(sender As Object, e As EventArgs) As Task
        Function OneDriveDocumentOpenLinkInOneDriveButton_Click(sender As Object, e As EventArgs) As Task
        Function OneDriveDocumentCopyLinkToClipboardButton_Click(sender As Object, e As EventArgs) As Task
        Function OneDriveDocumentSendLinkByEmailButton_Click(sender As Object, e As EventArgs) As Task
        Function OneDriveDocumentUpdateOneDriveButton_Click(sender As Object, e As EventArgs) As Task
        Function OneDriveDocumentUpdateGartaNiaButton_Click(sender As Object, e As EventArgs) As Task
        Function OneDriveDocumentDeleteFromOneDriveButton_Click(sender As Object, e As EventArgs) As Task
        Function OneDriveDocumentUnpublishButton_Click(sender As Object, e As EventArgs) As Task
        Function OneDriveDocument_LocateInOneDrive() As Task

        Function GetPermissionsForm() As GartaNia.Client.Forms.Permission.PermissionList
        Function GetAgendaMeetingModeForm() As GartaNia.Client.UserInterface.Agenda.AgendaMeetingModeForm
        Function GetAgendaReadAllDecisionsForm() As GartaNia.Client.UserInterface.Agenda.AgendaReadAllDecisionsForm
        ''' <summary>
        ''' openerType defaults to OpenerType.unknown for calls through this interface; parentNode,
        ''' job and explorer must always be supplied.
        ''' </summary>
        Sub CreateNewOrganizationItem(parentNode As Fundamentals.Model.Nodes.NodeBase, job As Fundamentals.Enums.Job, explorer As GartaNia.Client.UserInterface.BaseClasses.ExplorerBase, Optional openerType As GartaNia.Client.ActionModel.Action.OpenerType = GartaNia.Client.ActionModel.Action.OpenerType.unknown)
        Sub EditSelectedInExplorerItems()
        Sub DeleteSelectedInExplorerItems()
        Sub EditLetterMailingListEntry(entry As GartaNia.Client.UserInterface.Contact.LetterMailinigListEntryItem)
        ''' <summary>
        ''' Lock and Unlock methods for the address book and task list explorers come in pairs;
        ''' IsTaskListExplorerLocked lets a caller query the task list state, but no query member is
        ''' declared for the address book lock.
        ''' </summary>
        Sub LockABexplorer()
        Sub UnlockABexplorer()
        Sub LockTaskListExplorer()
        Sub UnlockTaskListExplorer()
        Function IsTaskListExplorerLocked() As Boolean
        ''' <summary>
        ''' A writable Boolean, separate from the respondToSelect parameter of RefreshABTree; the
        ''' interface does not say how the two relate.
        ''' </summary>
        Property RespondToSelect() As Boolean
    End Interface
End Namespace
