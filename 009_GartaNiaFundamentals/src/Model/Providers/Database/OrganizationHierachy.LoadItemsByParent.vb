' Loads the child items shown under a node of the organization hierarchy: files, file shortcuts,
' contacts, saved searches, documents, agenda-item documents and the attachments of several
' parents. Each loader opens a typed reader over a query keyed by parent id and type, creates a
' hierarchy object per row, fills it through FillProperties and, for explorer columns, through
' FillCustomColumnsProperties, then closes the reader in a Finally block. Where columns are
' requested, the Part records of all child ids are fetched in one call first and loaded into a
' FieldExtractorCache that every row then reads from. Most loaders end by sorting on SortingHash
' when a sorting column exists, otherwise on DisplayName.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits Providers.OrganizationHierachy

        ''' <summary>
        ''' Builds the file children of a parent, optionally with explorer column values, and
        ''' returns them sorted by the configured sorting column or by display name.
        ''' </summary>
        Private Function LoadFilesByParent(parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOffline As Boolean, columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), fieldNameTypes As Dictionary(Of String, BaseFieldType), onlyBuiltInFieldsPresent As Boolean, dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), fillCustomColumns As Boolean, metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of BuiltInField) _
            ) As GartaNiaObjectList(Of HierarchyItem)
            Dim result As New GartaNiaObjectList(Of HierarchyItem)()

            ' The single sorting column chosen from sortingColumns decides three things below: the
            ' group name passed to the query, whether FillProperties treats the sort value as
            ' numeric, and the final sort key and direction.
            Dim sortingColumn = GetSortingColumn(sortingColumns)

            'Oszlophoz társított értékek beszerzése
            Dim fieldExtractorCache As New FieldExtractorCache(DatabaseProvider)

            ' Declared outside the Try so the Finally block can close the reader even if the query
            ' or a row fails.
            Dim dr As OrganizationHierachy_LoadFilesByParent = Nothing

            Try
                ' Part prefetching happens only when there are columns to show; with no columns
                ' the cache stays empty and fieldNameTypes is never read here.
                If columns IsNot Nothing AndAlso columns.Count > 0 Then
                    ' Fetches the ids of the files this call will list, so that their Part rows
                    ' can be loaded in one round trip instead of one per file.
                    Dim fileIDs = LoadFileIDsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType)

                    Dim fieldNameList As New List(Of String)
                    ' Only fields whose type is a Part_Case, Part_Organization or Part_Person
                    ' reference need Part records; other field types are left out of the name
                    ' list.
                    For Each keyValuePair In fieldNameTypes
                        If keyValuePair.Value = BaseFieldType.Part_Case OrElse keyValuePair.Value = BaseFieldType.Part_Organization OrElse keyValuePair.Value = BaseFieldType.Part_Person Then
                            fieldNameList.Add(keyValuePair.Key)
                        End If
                    Next

                    ' Both lists are sent as comma-joined strings, so file ids 5 and 9 with fields
                    ' A and B become "5,9" and "A,B". An empty id or field list gives an empty
                    ' string.
                    Dim parts = DatabaseProvider.Part.LoadByIdListFieldNameList(TableId.File, String.Join(",", fileIDs.ToArray()), String.Join(",", fieldNameList.ToArray()))

                    ' Every FillCustomColumnsProperties call in the loop below receives this same
                    ' cache, so Part lookups are served from memory.
                    fieldExtractorCache.InitializePartCache(parts)
                End If

                ' Stays empty and non-numeric when no sorting column exists, which the query
                ' receives as an empty group name.
                Dim groupName As String = ""
                Dim isNumeric As Boolean = False
                If sortingColumn IsNot Nothing Then
                    groupName = sortingColumn.ValuePattern
                    isNumeric = sortingColumn.IsNumeric
                End If

                ' The sorting column's ValuePattern is handed to the query as the group name, so
                ' the reader can return the value the SortingHash sort uses.
                dr = New OrganizationHierachy_LoadFilesByParent(OrganizationHierachy_LoadFilesByParent_DR(parentId, parentType, fileViewId, nextNodeId, nextNodeType, isOffline, groupName))
                ' Read once before the loop so every file row is filled with the same user setting
                ' value.
                Dim onlyFileStatusAlter As String = Settings.AllSettings(SettingEnum.OrganizationHierachy_OnlyFileStatusAlter).Value(TypeSetting.UserSetting, False)

                While dr.Read()
                    Dim file As New Organization.File(DatabaseProvider)

                    FillProperties(file, dr, isNumeric, onlyFileStatusAlter, parentType)
                    ' When fillCustomColumns is False the visible column values are skipped, but
                    ' the sorting column pass below can still run.
                    If fillCustomColumns Then
                        FillCustomColumnsProperties(Nothing, file, Nothing, Nothing, columns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)
                    End If

                    ' A second pass with the sorting columns runs only when more than one sorting
                    ' column is configured.
                    If sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 1 Then
                        FillCustomColumnsProperties(Nothing, file, Nothing, Nothing, sortingColumns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)
                    End If

                    ' Distinguishes real children from the shortcut entries built by
                    ' LoadFileShortCutsByParent, which set this flag to True.
                    file.IsShortCut = False
                    result.Add(file)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If

                ' Sorting runs inside Finally, so it happens even when reading fails; the list is
                ' then not returned because the exception propagates.
                Dim parentSortOrder = ListSortDirection.Ascending
                If parentType = NodeType.File Then
                    ' A parent that is itself a file supplies its own display-name direction;
                    ' every other parent type sorts ascending.
                    parentSortOrder = Model.File.GetSortingOrder(DatabaseProvider, parentId)
                End If

                result.SortingType = SortingType
                If sortingColumn IsNot Nothing Then
                    Dim sortOrder As ListSortDirection
                    ' Any SortMode other than Asc sorts descending.
                    If sortingColumn.Sorting = SortMode.Asc Then
                        sortOrder = ListSortDirection.Ascending
                    Else
                        sortOrder = ListSortDirection.Descending
                    End If
                    ' SortingHash is the per-item value prepared from the sorting column; it is
                    ' used instead of DisplayName whenever a sorting column was found.
                    result.Sort("SortingHash", sortOrder)
                Else
                    result.SortingType = SortingType
                    result.Sort("DisplayName", parentSortOrder)
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Lists the contacts under a parent with no column values and no sorting, so items stay in
        ''' reader order.
        ''' </summary>
        Private Function LoadContactsByParent(parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType) As GartaNiaObjectList(Of HierarchyItem)
            Dim result As New GartaNiaObjectList(Of HierarchyItem)()

            Dim dr As OrganizationHierachy_LoadContactsByParent = Nothing
            Try
                ' The query receives only the parent id and type; the remaining arguments are
                ' fixed at 0, 0 and Nothing.
                dr = New OrganizationHierachy_LoadContactsByParent(OrganizationHierachy_LoadContactsByParent_DR(parentId, parentType, 0, 0, Nothing))
                While dr.Read()
                    Dim contact As New Organization.Contact(DatabaseProvider)
                    FillProperties(contact, dr)

                    result.Add(contact)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Lists the saved searches under a parent in reader order, following the same
        ''' read-fill-close pattern as the contact loader.
        ''' </summary>
        Private Function LoadSavedSearchesByParent(parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType) As GartaNiaObjectList(Of HierarchyItem)
            Dim result As New GartaNiaObjectList(Of HierarchyItem)()

            Dim dr As OrganizationHierachy_LoadSavedSearchesByParent = Nothing
            Try
                ' Called with the same fixed trailing arguments as the contact query.
                dr = New OrganizationHierachy_LoadSavedSearchesByParent(OrganizationHierachy_LoadSavedSearchesByParent_DR(parentId, parentType, 0, 0, Nothing))
                While dr.Read()
                    Dim savedSearch As New Organization.SavedSearch(DatabaseProvider)
                    FillProperties(savedSearch, dr)

                    result.Add(savedSearch)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Lists shortcut entries that point to files from the given parent; each entry is a File
        ''' object flagged as a shortcut and placed under the requested parent.
        ''' </summary>
        Private Function LoadFileShortCutsByParent(parentId As Integer, parentType As NodeType, fileViewId As Integer, columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), fieldNameTypes As Dictionary(Of String, BaseFieldType), onlyBuiltInFieldsPresent As Boolean, dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of BuiltInField) _
            ) As GartaNiaObjectList(Of HierarchyItem)
            Dim result As New GartaNiaObjectList(Of HierarchyItem)()

            ' Used as in LoadFilesByParent: group name and numeric flag for the query and
            ' FillProperties, then the final sort key.
            Dim sortingColumn = GetSortingColumn(sortingColumns)

            'Oszlophoz társított értékek beszerzése
            Dim fieldExtractorCache As New FieldExtractorCache(DatabaseProvider)

            'fájl részletek
            If columns IsNot Nothing AndAlso columns.Count > 0 Then
                ' Ids are those of the files the shortcuts point to, since their Part records are
                ' what the columns display.
                Dim shortcutedfileIDs = LoadShortcutedFileIDsByParent(parentId, parentType)

                Dim fieldNameList As New List(Of String)
                For Each keyValuePair In fieldNameTypes
                    If keyValuePair.Value = BaseFieldType.Part_Case OrElse keyValuePair.Value = BaseFieldType.Part_Organization OrElse keyValuePair.Value = BaseFieldType.Part_Person Then
                        fieldNameList.Add(keyValuePair.Key)
                    End If
                Next

                ' Part rows are keyed by file ids, matching the TableId.File table, in the same
                ' comma-joined form as the file loader.
                Dim parts = DatabaseProvider.Part.LoadByIdListFieldNameList(TableId.File, String.Join(",", shortcutedfileIDs.ToArray()), String.Join(",", fieldNameList.ToArray()))

                fieldExtractorCache.InitializePartCache(parts)
            End If

            Dim groupName As String = ""
            Dim isNumeric As Boolean = False

            If sortingColumn IsNot Nothing Then
                groupName = sortingColumn.ValuePattern
                isNumeric = sortingColumn.IsNumeric
            End If

            ' Unlike the file loader, the query here runs after the prefetch and outside the
            ' earlier Try, so only reading and sorting are covered by the Finally.
            Dim dr As OrganizationHierachy_LoadFileShortCutsByParent = Nothing
            Try
                dr = New OrganizationHierachy_LoadFileShortCutsByParent(OrganizationHierachy_LoadFileShortCutsByParent_DR(parentId, parentType, fileViewId, groupName))
                While dr.Read()
                    Dim file As New Organization.File(DatabaseProvider)

                    FillProperties(file, dr, isNumeric)
                    ' The parent is set to the node being expanded, not to the file's own
                    ' location, so the shortcut appears under the requested node.
                    file.ParentId = parentId
                    file.ParentType = parentType
                    file.IsShortCut = True
                    ' Keeps the shortcut's own id next to the target file's data so the shortcut
                    ' entry can be told apart from the file itself.
                    file.ShortCutId = dr.ShortCutId
                    ' Columns are always filled here; there is no fillCustomColumns switch and no
                    ' second pass for sorting columns.
                    FillCustomColumnsProperties(Nothing, file, Nothing, Nothing, columns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)
                    ' CustomData is cleared after the column values have been taken from it.
                    file.CustomData = ""

                    result.Add(file)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If

                Dim parentSortOrder = ListSortDirection.Ascending
                If parentType = NodeType.File Then
                    parentSortOrder = Model.File.GetSortingOrder(DatabaseProvider, parentId)
                End If

                result.SortingType = SortingType
                If sortingColumn IsNot Nothing Then
                    Dim sortOrder As ListSortDirection
                    If sortingColumn.Sorting = SortMode.Asc Then
                        sortOrder = ListSortDirection.Ascending
                    Else
                        sortOrder = ListSortDirection.Descending
                    End If
                    result.Sort("SortingHash", sortOrder)
                Else
                    result.Sort("DisplayName", parentSortOrder)
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Loads the documents attached to several parents at once, filling columns from an
        ''' explorer view and sorting alphabetically by display name.
        ''' </summary>
        Public Overrides Function LoadAttachmentsByParents(parentIds As String, parentTypes As String, explorerViewId As Integer) As GartaNiaObjectList(Of HierarchyItem)
            ' Passed into GetExplorerViewInformation together with the other locals below; the
            ' column definitions used for every row come from that call.
            Dim loadKeresztrejtek = False
            Dim onlyBuiltInFieldsPresent = False
            Dim fieldNameTypes As New Dictionary(Of String, BaseFieldType)

            Dim columns As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim sortingColumns As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)

            Dim metaFieldList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
            Dim builtInFieldList As GartaNiaObjectList(Of BuiltInField) = Nothing

            Dim explorerViewRowCount As Integer = 0

            GetExplorerViewInformation(DatabaseProvider, explorerViewId, columns, sortingColumns, fieldNameTypes, onlyBuiltInFieldsPresent, explorerViewRowCount, metaFieldList, builtInFieldList, loadKeresztrejtek)

            Dim result As New GartaNiaObjectList(Of HierarchyItem)()

            'Oszlophoz társított értékek beszerzése
            Dim fieldExtractorCache As New FieldExtractorCache(DatabaseProvider)

            Dim dr As OrganizationHierachy_LoadAttachmentsByParents = Nothing
            Try
                ' parentIds and parentTypes are passed to the query unchanged as strings.
                dr = New OrganizationHierachy_LoadAttachmentsByParents(OrganizationHierachy_LoadAttachmentsByParents_DR(parentIds, parentTypes))
                While dr.Read()
                    Dim document As New Organization.Document(DatabaseProvider)

                    FillProperties(document, dr)

                    ' Date, time, offset, row count and culture arguments are blank or zero here,
                    ' and onlyBuiltInFieldsPresent is passed as False whatever the view reported.
                    FillCustomColumnsProperties(document, Nothing, Nothing, Nothing, columns, fieldNameTypes, False, "", "", 0, 0, 0, "", fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)

                    ' As in the other loaders, a sorting-column pass runs only for more than one
                    ' sorting column.
                    If sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 1 Then
                        FillCustomColumnsProperties(document, Nothing, Nothing, Nothing, sortingColumns, fieldNameTypes, False, "", "", 0, 0, 0, "", fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)
                    End If

                    document.CustomData = ""

                    result.Add(document)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' The sort always uses DisplayName ascending, even when a sorting column exists, and
            ' runs after the Finally, so a read failure skips it.
            result.Sort("DisplayName", ListSortDirection.Ascending)

            Return result
        End Function

        ''' <summary>
        ''' Central document loader: lists documents under a parent, optionally limited to an email
        ''' group, filling column data unless in paging mode and sorting only when no email group is
        ''' requested.
        ''' </summary>
        Private Overloads Function LoadDocumentsByParent(parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOffline As Boolean, columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), fieldNameTypes As Dictionary(Of String, BaseFieldType), onlyBuiltInFieldsPresent As Boolean, dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of BuiltInField), Optional emailGroupName As String = "", Optional emailGroup As EmailGroupType = EmailGroupType.Undefined, Optional emailGroupVirtualId As Integer = 0, Optional parentEmailGroupExpanded As Boolean = False, Optional loadCustomData As Boolean = False, Optional loadItemsForEmailGroup As Boolean = False, Optional isPagingMode As Boolean = False, Optional sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = Nothing, Optional folderType As Model.FileFolder.FolderTypes = Model.FileFolder.FolderTypes.Regular, Optional showAllDocumentsInCase As Boolean = False, Optional useExistingCustomData As Boolean = False _
            ) As GartaNiaObjectList(Of HierarchyItem)
            Dim result As New GartaNiaObjectList(Of HierarchyItem)()

            'Oszlophoz társított értékek beszerzése
            Dim fieldExtractorCache As New FieldExtractorCache(DatabaseProvider)

            Dim sortingColumn = GetSortingColumn(sortingColumns)

            'iktatóhoz
            If columns IsNot Nothing AndAlso columns.Count > 0 Then
                ' showAllDocumentsInCase is passed on so the prefetched ids match the rows the
                ' main query returns.
                Dim documentIDs = LoadDocumentIDsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, showAllDocumentsInCase)

                Dim fieldNameList As New List(Of String)
                For Each keyValuePair In fieldNameTypes
                    If keyValuePair.Value = BaseFieldType.Part_Case OrElse keyValuePair.Value = BaseFieldType.Part_Organization OrElse keyValuePair.Value = BaseFieldType.Part_Person Then
                        fieldNameList.Add(keyValuePair.Key)
                    End If
                Next

                ' Same Part prefetch as for files, but keyed by document ids against
                ' TableId.Document.
                Dim parts = DatabaseProvider.Part.LoadByIdListFieldNameList(TableId.Document, String.Join(",", documentIDs.ToArray()), String.Join(",", fieldNameList.ToArray()))

                fieldExtractorCache.InitializePartCache(parts)
            End If

            Dim groupName As String = ""
            Dim isNumeric As Boolean = False

            If sortingColumn IsNot Nothing Then
                groupName = sortingColumn.ValuePattern
                isNumeric = sortingColumn.IsNumeric
            End If

            Dim dr As OrganizationHierachy_LoadDocumentsByParent = Nothing
            Try
                ' For a HomeOffice parent with id 48 the query runs with parent id 0 and every
                ' grouping option blanked, and the rows' attachment data is copied later in the
                ' loop.
                If parentType = NodeType.HomeOffice AndAlso parentId = 48 Then
                    dr = New OrganizationHierachy_LoadDocumentsByParent(OrganizationHierachy_LoadDocumentsByParent_DR(0, parentType, documentViewId, nextNodeId, nextNodeType, isOffline, "", EmailGroupType.Undefined, False, "", False, False))
                Else
                    ' Folder type is reduced to a flag that is True only for AgendaItem folders.
                    dr = New OrganizationHierachy_LoadDocumentsByParent(OrganizationHierachy_LoadDocumentsByParent_DR(parentId, parentType, documentViewId, nextNodeId, nextNodeType, isOffline, emailGroupName, emailGroup, loadItemsForEmailGroup, groupName, folderType = Model.FileFolder.FolderTypes.AgendaItem, showAllDocumentsInCase))
                End If
                Dim datePeriod = EmailGroupDatePeriod.Undefined
                If emailGroup = EmailGroupType.SentDate Then
                    ' A sent-date group name holds three ';'-separated parts, and the third is the
                    ' period number; for "x;y;2" the period becomes 2. With any other part count
                    ' the period stays Undefined and no row is filtered out.
                    Dim emailGroupItems = emailGroupName.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                    If emailGroupItems.Count = 3 Then
                        ' CInt raises an exception if the third part is not numeric, which ends
                        ' the load through the Finally block.
                        datePeriod = CType(CInt(emailGroupItems(2)), EmailGroupDatePeriod)
                    End If
                End If

                While dr.Read()
                    Dim document As New Organization.Document(DatabaseProvider)
                    ' emailGroup is passed so FillProperties can fill the row for the requested
                    ' grouping.
                    FillProperties(document, dr, emailGroup, isNumeric)

                    Dim dateFrom As Date
                    Dim dateTo As Date
                    ' A row is kept unless a sent-date group with a known period is requested and
                    ' the document's sent or received date maps to a different period; the
                    ' dateFrom and dateTo values the call returns are not used.
                    If emailGroup <> EmailGroupType.SentDate OrElse datePeriod = EmailGroupDatePeriod.Undefined OrElse Functions.DateTime.DateToEmailGroupDatePeriod(document.EmailSentReceivedDate, dateFrom, dateTo) = datePeriod Then
                        ' Paging mode skips visible column values, while the sorting-column pass
                        ' below still runs.
                        If Not isPagingMode Then
                            FillCustomColumnsProperties(document, Nothing, Nothing, Nothing, columns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, useExistingCustomData)
                        End If

                        If sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 1 Then
                            FillCustomColumnsProperties(document, Nothing, Nothing, Nothing, sortingColumns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, useExistingCustomData)
                        End If


                        ' RealParent keeps where the document actually lives, while ParentId and
                        ' ParentType record the node it is listed under.
                        document.RealParentType = CType(dr.NodeType, NodeType)
                        document.RealParentId = dr.RefNodeId
                        document.ParentId = parentId
                        document.ParentType = parentType
                        document.IsShortCut = False
                        document.EmailGroupVirtualId = emailGroupVirtualId
                        document.ParentEmailGroupExpanded = parentEmailGroupExpanded

                        ' Same condition as the query choice above; only those rows carry
                        ' attachment data from the reader.
                        If parentType = NodeType.HomeOffice And parentId = 48 Then
                            document.Attachments = dr.Attachments
                        End If

                        If document.AgendaItemId > 0 Then
                            ' Loads the agenda item once per document that references one, so each
                            ' such row costs an extra provider call.
                            document.AgendaItem = DatabaseProvider.AgendaItem.LoadById(document.AgendaItemId)
                        End If
                        ' Unless loadCustomData is requested, CustomData is cleared after the
                        ' column values have been filled from it.
                        If Not loadCustomData Then
                            document.CustomData = ""
                        End If
                        result.Add(document)
                    End If
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Documents listed for an email group are returned in reader order; sorting applies
            ' only when no group is requested.
            If emailGroup = EmailGroupType.Undefined Then
                ' The document sorting logic is read as a user setting from a drop-down value.
                Dim rikSortingType = DirectCast(GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(DatabaseProvider, SettingEnum.OrganizationHierachy_DocumentSortingLogic), GartaNia.Fundamentals.Model.Setting.DropDownValueNew)(TypeSetting.UserSetting)

                Dim parentSortOrder = ListSortDirection.Ascending
                If parentType = NodeType.File Then
                    parentSortOrder = Model.File.GetSortingOrder(DatabaseProvider, parentId)
                End If

                result.SortingType = rikSortingType
                If sortingColumn IsNot Nothing Then
                    Dim sortOrder As ListSortDirection
                    If sortingColumn.Sorting = SortMode.Asc Then
                        sortOrder = ListSortDirection.Ascending
                    Else
                        sortOrder = ListSortDirection.Descending
                    End If

                    ' A sort on the "[ExplorerView_Name]" pattern keeps the configured sorting
                    ' logic; any other sorting column switches the list to alphabetic logic.
                    If sortingColumn.ValuePattern = "[ExplorerView_Name]" Then
                        result.SortingType = rikSortingType
                    Else
                        result.SortingType = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.OrganizationSortingLogic_Alphabetic
                    End If
                    ' Direction comes from the sorting column, as in the file loader, not from the
                    ' parent file's order.
                    result.Sort("SortingHash", sortOrder)
                Else
                    ' Without a sorting column, a file parent's own direction applies and other
                    ' parents sort ascending.
                    result.Sort("DisplayName", parentSortOrder)
                End If
            End If

            Return result
        End Function

        ''' <summary>
        ''' Lists the agenda-item entries under a parent as Document objects with column values,
        ''' sorted by display name ascending.
        ''' </summary>
        Private Function LoadAgendaItemsByParent(parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), fieldNameTypes As Dictionary(Of String, BaseFieldType), onlyBuiltInFieldsPresent As Boolean, dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of BuiltInField), Optional loadCustomData As Boolean = False) As GartaNiaObjectList(Of HierarchyItem)
            Dim result As New GartaNiaObjectList(Of HierarchyItem)()

            'Oszlophoz társított értékek beszerzése
            Dim fieldExtractorCache As New FieldExtractorCache(DatabaseProvider)

            Dim dr As OrganizationHierachy_LoadAgendaItemsByParent = Nothing
            Try
                dr = New OrganizationHierachy_LoadAgendaItemsByParent(OrganizationHierachy_LoadAgendaItemsByParent_DR(parentId, parentType, documentViewId, nextNodeId, nextNodeType))
                While dr.Read()
                    Dim document As New Organization.Document(DatabaseProvider)

                    FillProperties(document, dr)

                    ' Columns are always filled here; there is no paging switch and no
                    ' sorting-column pass.
                    FillCustomColumnsProperties(document, Nothing, Nothing, Nothing, columns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)

                    document.RealParentType = CType(dr.NodeType, NodeType)
                    document.RealParentId = dr.RefNodeId
                    document.ParentId = parentId
                    document.ParentType = parentType
                    document.IsShortCut = False

                    ' Attaches the referenced agenda item object to each document that has an
                    ' agenda item id greater than zero.
                    If document.AgendaItemId > 0 Then
                        document.AgendaItem = DatabaseProvider.AgendaItem.LoadById(document.AgendaItemId)
                    End If

                    ' CustomData is kept only when loadCustomData is True, after the column values
                    ' have been taken from it.
                    If Not loadCustomData Then
                        document.CustomData = ""
                    End If
                    result.Add(document)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Runs after the Finally, so a failing read leaves nothing sorted or returned.
            result.Sort("DisplayName", ListSortDirection.Ascending)

            Return result
        End Function
    End Class
End Namespace
