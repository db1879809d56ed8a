' Builds the list of child items shown under a selected tree node, and also provides a short
' sender summary for email lists and a template search by title. LoadByParent first drops out
' early for parents the favourite tab may no longer show. It then normalizes the parent type,
' reads the explorer view's columns, sorting columns and field set when that type supports a
' column view, and optionally logs the visit. It takes exactly one branch by parent type, where
' several Load...ByParent helpers append to one shared result list. Every helper gets the same
' view data, date and time formats, offsets and culture, so rows are formatted alike, and the
' combined list is then sorted according to the view. LoadTemplatesByTitle turns each reader row
' into a Document through FillProperties.
Imports Microsoft.Data.SqlClient
Imports System.IO
Imports GartaNia.JqGrid.Functions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Caching
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.FileFolder
Imports GartaNia.Fundamentals.Model.MetaForms
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Model.Favourites
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Enums.Designer
Imports StringHelperFunctions

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy


        ''' <summary>
        ''' Returns the children of one parent node as a flat list. The caller's parentType,
        ''' parentId and favListFilter choose which loaders run, and the many format and view
        ''' arguments are passed through unchanged to those loaders. The order in which loaders
        ''' append items is the final order whenever the sort step at the end does not reorder the
        ''' list.
        ''' </summary>
        Public Overrides Function LoadByParent(parentId As Integer, parentType As Enums.NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As Enums.NodeType, isOffline As Boolean, logAction As Boolean, loadOnlyPublishedTemplates As Boolean, isOpenedFromFavouriteTab As Boolean, isRootForOfflineFolder As Boolean, shortCutId As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, Optional isImageFolder As Model.FileFolder.FolderTypes = Model.FileFolder.FolderTypes.Regular, Optional emailGroup As Enums.EmailGroupType = Enums.EmailGroupType.Undefined, Optional emailGroupName As String = "", Optional loadAllEmailGroupDocuments As Boolean = False, Optional loadCustomData As Boolean = False, Optional loadItemsForEmailGroup As Boolean = False, Optional loadEmailsWithoutEmailGroups As Boolean = False, Optional expandEmailConversation As Boolean = False, Optional emailConversationToExpand As String = "", Optional isPagingMode As Boolean = False, Optional fillCustomColumns As Boolean = False, Optional favListFilter As Enums.FavouritesListFilter = Enums.FavouritesListFilter.All, Optional showAllDocumentsInCase As Boolean = False, Optional pageNumber As Integer = 0) As GartaNiaObjectList(Of HierarchyItem)
            ' allowedFields is built from the provider and is not read again in this method.
            Dim allowedFields = New FieldExtractorCache(DatabaseProvider)
            ' This single list collects the output of every loader in the chosen branch. It is
            ' returned empty when the visibility check below fails.
            Dim returnList = New GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            ' Ha a bejrszavkhoz tartozo parent mr nem jelenik meg a Favourite tabon, akkor a childjai sem kelnek meg

            If isOpenedFromFavouriteTab AndAlso (parentType <> Enums.NodeType.FavoriteFolder AndAlso Not CanViewParent(parentId, parentType)) Then

                ' The early exit happens before any logging or field reload, so a hidden favourite
                ' parent leaves no log entry. A FavoriteFolder parent is never rejected here,
                ' because the CanViewParent check is skipped for it.
                Return returnList

            Else
                ' From this point on, every check uses the value returned here rather than the
                ' caller's value. This includes the column-view test, the logging types and the
                ' whole dispatch chain below.
                parentType = FixOuItemType(parentType)

                ' uj resz mert a contextus valtozott es ez atjon es ujolvassa a mezoket
                ConditionEvaluator.ForceReloadFields()
                ' vege
                Dim includeChildFolders As Boolean = (parentType = Enums.NodeType.Mappa AndAlso isImageFolder = Model.FileFolder.FolderTypes.Email AndAlso Not loadEmailsWithoutEmailGroups)

                ' These view collections start out empty, False or zero and are handed to
                ' GetExplorerViewInformation to fill. The same instances are then passed to every
                ' loader, so all branches share one set of columns, fields and sort columns.
                Dim onlyBuiltInFieldsPresent As Boolean = False

                Dim explorerViewFields As New Dictionary(Of String, BaseFieldType)
                Dim explorerViewColumns As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
                Dim sortingColumns As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
                Dim explorerViewRowCount As Integer = 0
                Dim selectFileFields As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)

                Dim enabledBuiltInFields As GartaNiaObjectList(Of BuiltInField)
                ' Only types with a column view fill the view data. For other types the column,
                ' sorting and field collections stay empty, enabledBuiltInFields stays Nothing, and
                ' onlyBuiltInFieldsPresent stays False, so every loader below must accept those values.
                If ExplorerView.SupportsColumnView(parentType) Then
                    GetExplorerViewInformation(DatabaseProvider, explorerViewId, explorerViewColumns, sortingColumns, explorerViewFields, onlyBuiltInFieldsPresent, explorerViewRowCount, selectFileFields, enabledBuiltInFields, includeChildFolders)
                End If

                ' Only the email-folder branch receives sortingDone as an argument. Every other
                ' branch leaves it True, so the sort block at the end runs for them.
                Dim sortingDone As Boolean = True

                ' A ViewContent entry is written only when logAction is set and the normalized
                ' parent is one of five container types. Virtual roots, templates, favourites and
                ' agenda parents are never logged here.
                If logAction Then
                    If parentType = Enums.NodeType.Dosszie OrElse parentType = Enums.NodeType.Organization OrElse parentType = Enums.NodeType.Mappa OrElse parentType = Enums.NodeType.OrganizationUnit OrElse parentType = Enums.NodeType.Torzs Then
                        ' The node type is turned into a table id by NodeTypeToTableId, and the
                        ' entry records the current user from the provider.
                        Model.Log.LogEntry.Log(DatabaseProvider, parentId, Enums.Convert.NodeTypeToTableId(parentType, True), DatabaseProvider.UserId, Model.Log.LogEntry.ActionType.ViewContent, "", "", 0)
                    End If
                End If

                ' The branches are tested in order and only the first match runs. FavoriteRoot is
                ' split by parentId: DailyMailRoot, FavouriteRoot, Clipboard, AlertRoot and
                ' TemplateRoot each have their own branch. A FavoriteRoot with any other id falls
                ' through to the later branches, and with showAllDocumentsInCase False it reaches
                ' the final Else.
                If parentType = Enums.NodeType.FavoriteRoot AndAlso parentId = Enums.VirtualNodeType.DailyMailRoot Then
                    returnList.AddRange(LoadDailyMail())

                ElseIf parentType = Enums.NodeType.EmployeeGoalRoot Then
                    returnList.AddRange(LoadDNWECases())

                ElseIf parentType = Enums.NodeType.FormRoot Then
                    returnList.AddRange(LoadFormsByParent(parentId, parentType))

                ElseIf parentType = Enums.NodeType.ArchiveRoot Then
                    ' The archive loaders are the only ones that receive pageNumber. Its default
                    ' of 0 is passed on as is.
                    returnList.AddRange(LoadArchieveByParent(parentId, parentType, pageNumber))

                ElseIf parentType = Enums.NodeType.AutomaticDiscardingRoot Then
                    returnList.AddRange(LoadAutomaticDiscardingArchieveItemsByParent(parentId, pageNumber))

                ElseIf parentType = Enums.NodeType.TemplateArchiveRoot Then
                    returnList.AddRange(LoadTemplateArchieveByParent(parentId, parentType))

                ElseIf parentType = Enums.NodeType.FavoriteRoot And parentId = Enums.VirtualNodeType.FavouriteRoot Then
                    ' At the favourites root, favourite folders are read with parent 0, while the
                    ' other loaders use parent -1 with type FavoriteFolder. For example, with
                    ' favListFilter ByCases the result holds favourite folders, then cases from
                    ' LoadFilesByParent, then saved searches.
                    returnList.AddRange(LoadFavouriteFoldesByParent(0))

                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByBusinessUnits Then
                        returnList.AddRange(LoadOusByParent(-1, Enums.NodeType.FavoriteFolder, explorerViewColumns, explorerViewFields, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, sortingColumns))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByFolders Then
                        returnList.AddRange(LoadFileFoldersByParent(-1, Enums.NodeType.FavoriteFolder, isRootForOfflineFolder, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, selectFileFields, enabledBuiltInFields))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByArchiveCabinets Then
                        returnList.AddRange(LoadOuFoldersByParent(-1, Enums.NodeType.FavoriteFolder, explorerViewColumns, explorerViewFields, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, sortingColumns))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByCases Then
                        ' Favourite cases and documents are loaded with document and file view
                        ' ids, next node and offline flag all zeroed or False. The caller's
                        ' navigation values are therefore ignored in the favourites views.
                        returnList.AddRange(LoadFilesByParent(-1, Enums.NodeType.FavoriteFolder, 0, 0, 0, 0, False, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, fillCustomColumns, selectFileFields, enabledBuiltInFields))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByDocuments Then
                        ' documents 
                        returnList.AddRange(LoadDocumentsByParent(-1, Enums.NodeType.FavoriteFolder, 0, 0, 0, 0, False, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, True, False, isPagingMode, sortingColumns, Model.FileFolder.FolderTypes.Regular, False, False))
                    End If
                    ' Contacts appear only when the filter is All. Saved searches, on the next
                    ' line, are added under every filter value.
                    If favListFilter = Enums.FavouritesListFilter.All Then
                        returnList.AddRange(LoadContactsByParent(-1, Enums.NodeType.FavoriteFolder, 0, 0, 0, 0))
                    End If
                    returnList.AddRange(LoadSavedSearchesByParent(-1, Enums.NodeType.FavoriteFolder, 0, 0, 0, 0))



                ElseIf parentType = Enums.NodeType.FavoriteRoot And parentId = Enums.VirtualNodeType.Clipboard Then
                    ' The clipboard uses the same document loader as favourites, but with the
                    ' parentId of the Clipboard node itself and the fourth flag from the end of
                    ' the boolean group set False instead of True.
                    returnList.AddRange(LoadDocumentsByParent(parentId, parentType, 0, 0, 0, 0, False, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, False, False, isPagingMode, sortingColumns, Model.FileFolder.FolderTypes.Regular, False, False))
                ElseIf parentType = Enums.NodeType.FavoriteRoot And parentId = Enums.VirtualNodeType.AlertRoot Then
                    ' File alerts are appended before document alerts, and that is their order in
                    ' an unsorted result.
                    returnList.AddRange(LoadFileAlerts())
                    returnList.AddRange(LoadDocumentAlerts())
                ElseIf parentType = Enums.NodeType.OrganizationUnit Then
                    returnList.AddRange(LoadOusByParent(parentId, parentType, explorerViewColumns, explorerViewFields, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, sortingColumns))
                    ' For the unit with id 1, only child units are listed. Folders, cases and case
                    ' shortcuts are loaded only for other units.
                    If parentId <> 1 Then
                        returnList.AddRange(LoadOuFoldersByParent(parentId, parentType, explorerViewColumns, explorerViewFields, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, sortingColumns))
                        returnList.AddRange(LoadFilesByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, fillCustomColumns, selectFileFields, enabledBuiltInFields))
                        returnList.AddRange(LoadFileShortCutsByParent(parentId, parentType, fileViewId, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, selectFileFields, enabledBuiltInFields))
                    End If
                ElseIf parentType = Enums.NodeType.Torzs Then
                    ' A Torzs parent lists folders, cases and case shortcuts but no child units,
                    ' unlike the OrganizationUnit branch.
                    returnList.AddRange(LoadOuFoldersByParent(parentId, parentType, explorerViewColumns, explorerViewFields, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, sortingColumns))
                    returnList.AddRange(LoadFilesByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, fillCustomColumns, selectFileFields, enabledBuiltInFields))
                    returnList.AddRange(LoadFileShortCutsByParent(parentId, parentType, fileViewId, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, selectFileFields, enabledBuiltInFields))
                ElseIf parentType = Enums.NodeType.TemplateEdit Then
                    returnList.AddRange(LoadFavouriteTemplates(loadOnlyPublishedTemplates, False))
                ElseIf TemplateBase.IsTempleteFolderType(parentType) OrElse (parentType = Enums.NodeType.FavoriteRoot And parentId = Enums.VirtualNodeType.TemplateRoot) Then
                    ' Only a TemplateDocumentFolder honours loadOnlyPublishedTemplates. Every
                    ' other template folder type, and the template root, passes False for that
                    ' argument.
                    If parentType = Enums.NodeType.TemplateDocumentFolder Then
                        returnList.AddRange(LoadTemplatesByParent(parentId, parentType, loadOnlyPublishedTemplates, False))
                    Else
                        returnList.AddRange(LoadTemplatesByParent(parentId, parentType, False, False))

                    End If
                ElseIf parentType = Enums.NodeType.FavoriteFolder Then
                    ' Ha a szlje egy FavoriteFolder, akkor a parent id-ja az, ami elrhet a FavoriteTreben, gy a benne lv elemek is szrhetk pl. savedsearches
                    returnList.AddRange(LoadFavouriteFoldesByParent(parentId))

                    Dim favoriteFolder = Global.GartaNia.Fundamentals.Model.HierachyItems.Organization.FavouriteFolder.LoadById(DatabaseProvider, parentId)

                    If favListFilter = Enums.FavouritesListFilter.All Then
                        returnList.AddRange(LoadContactsByParent(parentId, parentType, 0, 0, 0, 0))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByBusinessUnits Then
                        returnList.AddRange(LoadOusByParent(parentId, parentType, explorerViewColumns, explorerViewFields, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, sortingColumns))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByArchiveCabinets Then
                        returnList.AddRange(LoadOuFoldersByParent(parentId, parentType, explorerViewColumns, explorerViewFields, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, sortingColumns))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByFolders Then
                        returnList.AddRange(LoadFileFoldersByParent(parentId, parentType, isRootForOfflineFolder, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, selectFileFields, enabledBuiltInFields))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByCases Then
                        returnList.AddRange(LoadFilesByParent(parentId, parentType, 0, 0, 0, 0, False, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, fillCustomColumns, selectFileFields, enabledBuiltInFields))
                    End If
                    If favListFilter = Enums.FavouritesListFilter.All OrElse favListFilter = Enums.FavouritesListFilter.ByDocuments Then
                        ' documents
                        returnList.AddRange(LoadDocumentsByParent(parentId, parentType, 0, 0, 0, 0, False, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, False, False, isPagingMode, sortingColumns, Model.FileFolder.FolderTypes.Regular, False, False))
                    End If
                    returnList.AddRange(LoadSavedSearchesByParent(parentId, parentType, 0, 0, 0, 0))

                ElseIf includeChildFolders Then
                    ' This branch is taken only for a Mappa parent of folder type Email while
                    ' loadEmailsWithoutEmailGroups is False. The loader writes into returnList
                    ' directly instead of returning items, and it receives almost every argument
                    ' of this method, including sortingDone.
                    LoadEmailFolderItemsByParent(returnList, explorerViewColumns, explorerViewRowCount, explorerViewFields, onlyBuiltInFieldsPresent, sortingDone, parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, logAction, loadOnlyPublishedTemplates, isOpenedFromFavouriteTab, isRootForOfflineFolder, shortCutId, explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, isImageFolder, emailGroup, emailGroupName, loadAllEmailGroupDocuments, loadCustomData, loadItemsForEmailGroup, loadEmailsWithoutEmailGroups, expandEmailConversation, emailConversationToExpand, isPagingMode, sortingColumns, selectFileFields, enabledBuiltInFields)

                ElseIf parentType = Enums.NodeType.Dosszie Then
                    ' A Dosszie parent lists only documents and, when online, document shortcuts.
                    ' Offline mode skips every shortcut load.
                    returnList.AddRange(LoadDocumentsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, True, False, isPagingMode, sortingColumns, Model.FileFolder.FolderTypes.Regular, False, False))
                    If Not isOffline Then
                        returnList.AddRange(LoadDocumentShortCutsByParent(parentId, parentType, documentViewId, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, False, sortingColumns, False))

                        ' A positive shortCutId adds the shortcuts stored under that id, read as a
                        ' SavedSearch parent and appended after the parent's own shortcuts.
                        If shortCutId > 0 Then
                            If (parentType = Enums.NodeType.Dosszie OrElse parentType = Enums.NodeType.SavedSearch) Then
                                returnList.AddRange(LoadDocumentShortCutsByParent(shortCutId, Enums.NodeType.SavedSearch, documentViewId, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, False, sortingColumns, False))
                            End If
                        End If
                    End If
                ElseIf parentType = Enums.NodeType.Researcher OrElse parentType = Enums.NodeType.Meeting OrElse parentType = Enums.NodeType.Arrangements OrElse parentType = Enums.NodeType.AgendaTemplate Then

                    ' LoadAgendaItemsByMeeting takes parentType before parentId, which is the
                    ' reverse of the order the other loaders use.
                    returnList.AddRange(LoadAgendaItemsByMeeting(parentType, parentId, documentViewId, fileViewId, nextNodeId, nextNodeType, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, False))
                ElseIf Enums.Convert.CanCovertNodeTypeToAgendaCommitteeChild(parentType) Then
                    ' Any parent type that CanCovertNodeTypeToAgendaCommitteeChild accepts is
                    ' handled here. This check runs only after the four meeting-related types
                    ' above have been ruled out.
                    returnList.AddRange(LoadAgendaItemsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, False))
                ElseIf showAllDocumentsInCase Then
                    ' With showAllDocumentsInCase set, only documents are loaded, and both the
                    ' caller's folder type and this flag are passed to the loader. Folders, cases
                    ' and shortcuts are left out.
                    returnList.AddRange(LoadDocumentsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, True, False, isPagingMode, sortingColumns, isImageFolder, showAllDocumentsInCase, False))
                Else
                    ' The default branch appends items in a fixed order: file folders, form
                    ' folders, cases, case shortcuts, documents, document shortcuts, then
                    ' saved-search shortcuts. Offline mode keeps only file folders, cases and
                    ' documents, because forms and every shortcut load sit behind Not isOffline.
                    returnList.AddRange(LoadFileFoldersByParent(parentId, parentType, isRootForOfflineFolder, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, selectFileFields, enabledBuiltInFields))

                    If Not isOffline Then
                        returnList.AddRange(LoadFormFoldersByParent(parentId, parentType, explorerViewColumns, explorerViewFields, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, sortingColumns))
                    End If

                    returnList.AddRange(LoadFilesByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, fillCustomColumns, selectFileFields, enabledBuiltInFields))

                    If Not isOffline Then
                        ' filealias
                        returnList.AddRange(LoadFileShortCutsByParent(parentId, parentType, fileViewId, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, selectFileFields, enabledBuiltInFields))
                    End If

                    ' Only this default branch and the showAllDocumentsInCase branch pass the
                    ' caller's isImageFolder value to the document loader. The other document
                    ' loads pass Regular.
                    returnList.AddRange(LoadDocumentsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, True, False, isPagingMode, sortingColumns, isImageFolder, False, False))

                    If Not isOffline Then
                        ' document alias

                        returnList.AddRange(LoadDocumentShortCutsByParent(parentId, parentType, documentViewId, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, False, sortingColumns, False))

                        ' This repeats the shortCutId step from the Dosszie branch for the parent
                        ' types that reach this default branch.
                        If shortCutId > 0 Then
                            If (parentType = Enums.NodeType.Dosszie OrElse parentType = Enums.NodeType.SavedSearch) Then
                                returnList.AddRange(LoadDocumentShortCutsByParent(shortCutId, Enums.NodeType.SavedSearch, documentViewId, explorerViewColumns, explorerViewFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, selectFileFields, enabledBuiltInFields, "", Enums.EmailGroupType.Undefined, 0, False, False, sortingColumns, False))
                            End If
                        End If

                    End If

                End If
                Dim isSimpleColumnViewSorting As Boolean = False

                ' The flag is read from the shared sorting columns once the branch has run,
                ' whichever branch it was.
                isSimpleColumnViewSorting = sortingColumns.IsSimpleColumnViewSorting

                ' The first condition needs a saved view (id above 0) with at least two sorting
                ' columns. The second covers the case of no view at all, or sorting columns that
                ' report simple column sorting.
                If sortingDone Then

                    ' A saved view with more than one sorting column sorts by those columns. With no view, only
                    ' the list's SortingType is set, and the list is sorted only when the sorting columns ask
                    ' for simple column sorting. A view with one sorting column and no simple sorting keeps
                    ' the order in which the loaders appended items.
                    If explorerViewId > 0 AndAlso sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 1 Then

                        ' The class's SortingType is copied onto the list before the list is
                        ' sorted. The sort itself uses the view's sorting columns and the caller's
                        ' culture, so text ordering follows cultureName.
                        returnList.SortingType = SortingType
                        returnList.Sort(sortingColumns, False, cultureName)

                    ElseIf explorerViewId = 0 OrElse isSimpleColumnViewSorting Then

                        ' File.GetSortingOrder is called only for an Organization parent. Its
                        ' result is held in a local that this method does not read.
                        If (parentType = Enums.NodeType.Organization) Then
                            Dim fileSortList = Global.GartaNia.Fundamentals.Model.File.GetSortingOrder(DatabaseProvider, parentId)

                        End If
                        ' When there is no view and no simple sorting, the list only receives
                        ' SortingType, and the items stay in the order the branch appended them.
                        returnList.SortingType = SortingType
                        If isSimpleColumnViewSorting Then
                            returnList.Sort(sortingColumns, False, cultureName)
                        End If
                    End If
                End If
                Return returnList
            End If
        End Function

        Private Function EmailListGetSenders(emailList As GartaNiaObjectList(Of HierarchyItem)) As String
            Dim counter As Integer = 0
            Dim delimiter As String = "; "

            ' The output starts with the delimiter, so the duplicate test below also matches the
            ' first name. Without it, "; Ann; " would not be found in "Ann; ".
            Dim output = delimiter

            Dim doc As HierachyItems.Organization.Document

            ' the criteria is set to cut off the email adress with the variance's in display name
            Dim onlyNameAndNoMailFilterCriteria = "\(.*\)"

            Dim rgx As Regex = New Regex(onlyNameAndNoMailFilterCriteria)

            For Each doc In emailList

                ' counter counts participant tokens that have been examined, duplicates included,
                ' across all emails. So "Ann; Ann" stops after two tokens and yields just "Ann".
                If counter >= 2 Then
                    Exit For
                End If

                ' Participants are split on ";" with empty entries removed. The space that follows
                ' each semicolon is removed later by Trim after the regex replace.
                Dim tokens = doc.EmailParticipantList.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                For Each item As String In tokens

                    item = rgx.Replace(item, "").Trim()

                    If counter >= 2 Then
                        Exit For
                    End If

                    ' A name is added only if it is not already present, surrounded by delimiters,
                    ' which makes the match a whole-entry match. "Ann" does not block "Anne".
                    If Not output.Contains(delimiter & item & delimiter) Then
                        output &= item & delimiter
                    End If

                    counter += 1
                Next
            Next

            ' Trimming with the delimiter's characters strips every leading and trailing ";" and
            ' space, not only one "; ". "; Ann; Bob; " therefore becomes "Ann; Bob".
            Return output.TrimStart(delimiter.ToCharArray).TrimEnd(delimiter.ToCharArray)
        End Function

        ''' <summary>
        ''' Returns every template row that the stored query finds for searchFor, with each row
        ''' filled into a new Document. A search with no matches returns an empty list.
        ''' </summary>
        Public Overrides Function LoadTemplatesByTitle(searchFor As String) As GartaNiaObjectList(Of HierarchyItem)
            Dim returnList = New GartaNiaObjectList(Of HierarchyItem)
            Dim dr As OrganizationHierachy_LoadTemplatesByTitle = Nothing
            Try
                ' The raw reader from OrganizationHierachy_LoadTemplatesByTitle_DR is wrapped in
                ' the typed reader, which is then read row by row.
                dr = New OrganizationHierachy_LoadTemplatesByTitle(OrganizationHierachy_LoadTemplatesByTitle_DR(searchFor))
                While dr.Read
                    Dim doc = New HierachyItems.Organization.Document(DatabaseProvider)
                    ' FillProperties copies the current row's columns into the new Document, so it
                    ' must be called before dr.Read moves to the next row.
                    Me.FillProperties(doc, dr)
                    returnList.Add(doc)
                End While
            Finally
                ' The Finally block closes the reader whether the loop ends normally or a row
                ' throws. The Nothing check covers a failure inside the constructor, where dr has
                ' not yet been assigned.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return returnList
        End Function

    End Class
End Namespace
