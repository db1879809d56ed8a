' Turns database rows into explorer tree items of several kinds: agenda-item documents under a
' meeting, email groups under a file folder, shortcut documents under a parent, and the current
' provider user's favourite folders. The three reader-based loaders share a pattern: open a typed
' reader wrapper, map each row with FillProperties, set the parent fields, and close the reader in
' a Finally block. LoadEmailGroupsByParent first calls LoadEmailGroupsByParentPreStage, then
' merges the raw groups when grouping is by sent date. Both document loaders create one
' FieldExtractorCache per call and hand it to FillCustomColumnsProperties for every row.
Imports System.Data.Common

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits Providers.OrganizationHierachy

#Region "Methods"

        ''' <summary>
        ''' Builds one Document item per row returned for the meeting, agenda item type and document
        ''' view. Each item is re-parented under the meeting, and the list is returned sorted by
        ''' display name.
        ''' </summary>
        Private Function LoadAgendaItemsByMeeting(nodetype As Enums.NodeType,
                                                  meetingId As Integer,
                                                  documentViewId As Integer,
                                        fileViewId As Integer,
                                        nextNodeId As Integer, nextNodeType As Enums.NodeType, columns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor),
                                        fieldNameTypes As System.Collections.Generic.Dictionary(Of String, Enums.Designer.BaseFieldType), onlyBuiltInFieldsPresent As Boolean,
                                        dateFormat As String,
                                        timeFormat As String, explorerViewRowCount As Integer,
                                        localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, metaFieldList As GartaNiaObjectList(Of Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of Enums.Designer.BuiltInField), Optional loadCustomData As Boolean = False) As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            Dim agendaItemType As Enums.AgendaItemType
            Dim hierarchyItems As New GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            ' The agenda item type is derived from the caller's node type, and only that value,
            ' not the node type itself, is passed to the query.
            agendaItemType = Functions.Agenda.GetAgendaItemTypeByNodeType(nodetype)

            ' A single cache serves every row in the loop, so extraction data gathered for one row
            ' can be reused for the rows after it.
            Dim extractorCache As New GartaNia.Fundamentals.Model.FieldExtractorCache(DatabaseProvider)

            ' Kept as Nothing until the wrapper is built, so the Finally block skips Close if
            ' building the reader throws.
            Dim dr As OrganizationHierachy_LoadAgendaItemsByMeeting = Nothing
            Try
                dr = New OrganizationHierachy_LoadAgendaItemsByMeeting(OrganizationHierachy_LoadAgendaItemsByMeeting_DR(agendaItemType, meetingId, documentViewId, nextNodeId, nextNodeType))

                Do While dr.Read()
                    Dim file As New Model.HierachyItems.Organization.Document(DatabaseProvider)

                    FillProperties(file, dr)

                    ' Custom column values are filled per row, and the final False is passed
                    ' whether or not loadCustomData is set.
                    FillCustomColumnsProperties(file, Nothing, Nothing, Nothing, columns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, extractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)

                    ' The node the row really belongs to is kept in RealParentType and
                    ' RealParentId, while ParentId and ParentType below place the item under the
                    ' meeting in the tree.
                    file.RealParentType = CType(dr.NodeType, Enums.NodeType)
                    file.RealParentId = dr.RefNodeId

                    file.ParentId = meetingId
                    file.ParentType = Enums.NodeType.Meeting
                    file.IsShortCut = False

                    ' The agenda item costs one extra LoadById call per row, and only rows with a
                    ' positive AgendaItemId make it.
                    If (file.AgendaItemId > 0) Then
                        file.AgendaItem() = DatabaseProvider.AgendaItem.LoadById(file.AgendaItemId)
                    End If

                    ' Clearing happens after FillCustomColumnsProperties, so that call still sees
                    ' the item as FillProperties left it.
                    If (loadCustomData = False) Then
                        file.CustomData = ""
                    End If

                    hierarchyItems.Add(file)
                Loop

            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Sorting here discards the reader's row order.
            hierarchyItems.Sort("DisplayName", ComponentModel.ListSortDirection.Ascending)

            Return hierarchyItems

        End Function

        ''' <summary>
        ''' For SentDate and SentDateConversations, raw groups that share a DatePeriod are merged
        ''' into one item and given their stored expansion state. Every other group type returns the
        ''' pre-stage list unchanged.
        ''' </summary>
        Private Function LoadEmailGroupsByParent(parentId As Integer, emailGroupType As Enums.EmailGroupType) As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)
            Dim hierarchyItems As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            Dim emailGroupItems As New GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            emailGroupItems = Me.LoadEmailGroupsByParentPreStage(parentId, emailGroupType)

            If (emailGroupType = Enums.EmailGroupType.SentDate OrElse emailGroupType = Enums.EmailGroupType.SentDateConversations) Then

                Dim userId As Integer
                If (DatabaseProvider.CurrentUser IsNot Nothing) Then
                    userId = DatabaseProvider.CurrentUser.UserId
                End If

                hierarchyItems = New GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

                ' Only the first raw group seen for each DatePeriod is kept. Example: periods A,
                ' B, A with subitem counts 3, 2 and 4 give two items, A with 7 and B with 2.
                For Each item As Model.HierachyItems.Organization.EmailGroup In emailGroupItems

                    If (hierarchyItems.Any(Function(g As Model.HierachyItems.HierarchyItem) DirectCast(g, Model.HierachyItems.Organization.EmailGroup).DatePeriod = item.DatePeriod) = True) Then
                        'group uz je v zozname
                        Continue For
                    End If

                    ' The display name comes from the period alone, so merged rows can't differ in
                    ' name.
                    item.DisplayName = Functions.DateTime.EmailGroupDatePeriodToString(item.DatePeriod, Me.DatabaseProvider)

                    ' The sum covers every raw group with this period, this one included, taken
                    ' from the unmerged list.
                    item.SubitemsNumber = (From g As Model.HierachyItems.Organization.EmailGroup In emailGroupItems Where g.DatePeriod = item.DatePeriod Select g.SubitemsNumber).Sum()

                    hierarchyItems.Add(item)

                Next

                Dim filters As GartaNiaObjectList(Of Integer) = New GartaNiaObjectList(Of Integer)

                ' The returned list holds the integer values of the periods stored as expanded for
                ' this parent and group type.
                filters = Me.DatabaseProvider.FileFolder.GetSentDateGroupState(parentId, emailGroupType)

                For Each item As Model.HierachyItems.Organization.EmailGroup In hierarchyItems
                    ' Expanded is set on every merged item, true only when its period's integer
                    ' value is in the stored list.
                    item.Expanded = filters.Contains(CInt(item.DatePeriod))
                Next

                Return hierarchyItems

            End If

            Return emailGroupItems

        End Function
        ''' <summary>
        ''' Produces one EmailGroup per row with no merging, always parented to the given id as a
        ''' FileFolder.
        ''' </summary>
        Private Function LoadEmailGroupsByParentPreStage(parentId As Integer, emailGroupType As Enums.EmailGroupType) As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            Dim emailGroupItems As New GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)
            Dim virtualItemsCount As Integer = 0

            Dim dr As OrganizationHierachy_LoadEmailGroupsByParent = Nothing
            Try
                dr = New OrganizationHierachy_LoadEmailGroupsByParent(OrganizationHierachy_LoadEmailGroupsByParent_DR(parentId, emailGroupType))

                Do While dr.Read()

                    virtualItemsCount = virtualItemsCount + 1

                    Dim emailGroupItem As New Model.HierachyItems.Organization.EmailGroup(DatabaseProvider)

                    FillProperties(emailGroupItem, dr, emailGroupType)

                    emailGroupItem.ParentId = parentId
                    emailGroupItem.ParentType = Enums.NodeType.FileFolder
                    ' Ids are a 1-based sequence in reader order, not database keys. After
                    ' merging, the surviving Ids can have gaps, for example 1, 2 and 4.
                    emailGroupItem.Id = virtualItemsCount

                    emailGroupItems.Add(emailGroupItem)

                Loop

            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return emailGroupItems

        End Function

        ''' <summary>
        ''' Builds shortcut Document items under a parent, optionally limited to one email group
        ''' and, for SentDate, to one date period. Only loads without an email group are sorted
        ''' afterwards.
        ''' </summary>
        Private Function LoadDocumentShortCutsByParent(parentId As Integer, parentType As Enums.NodeType, documentViewId As Integer,
                                                        columns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor),
                                                        fieldNameTypes As System.Collections.Generic.Dictionary(Of String, Enums.Designer.BaseFieldType), onlyBuiltInFieldsPresent As Boolean,
                                                        dateFormat As String,
                                                        timeFormat As String, explorerViewRowCount As Integer,
                                                        localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, metaFieldList As GartaNiaObjectList(Of Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of Enums.Designer.BuiltInField),
                                Optional emailGroupName As String = "", Optional emailGroup As Enums.EmailGroupType = Enums.EmailGroupType.Undefined,
                                 Optional emailGroupVirtualId As Integer = 0, Optional parentEmailGroupExpanded As Boolean = False, Optional loadItemsForEmailGroup As Boolean = False, Optional sortingColumns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor) = Nothing, Optional useExistingCustomData As Boolean = False) As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            Dim hierarchyItems As New GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)
            ' May return Nothing, and then no sorting pattern is sent to the query and
            ' display-name sorting is used later.
            Dim sortingColumn As Model.Explorers.ExplorerColumnDescriptor = Me.GetSortingColumn(sortingColumns)

            Dim extractorCache As New GartaNia.Fundamentals.Model.FieldExtractorCache(DatabaseProvider)

            ' The part cache is preloaded only when columns are given, and that path then needs
            ' fieldNameTypes to be non-null.
            If (columns IsNot Nothing AndAlso columns.Count() > 0) Then

                Dim nodeIds As List(Of String) = LoadShortcutedDocumentIDsByParent(parentId, parentType)
                Dim namesOfFields As New List(Of String)
                Dim partCache As GartaNiaObjectList(Of Model.Part.Part)

                For Each fns As KeyValuePair(Of String, Enums.Designer.BaseFieldType) In fieldNameTypes
                    ' Only multi-line text, HTML editor and dictionary-rows fields are gathered
                    ' for the bulk part load.
                    If (fns.Value = Enums.Designer.BaseFieldType.MultiLineTextBox OrElse fns.Value = Enums.Designer.BaseFieldType.HTMLEditor OrElse fns.Value = Enums.Designer.BaseFieldType.DictionaryRows) Then
                        namesOfFields.Add(fns.Key)
                    End If
                Next

                ' One bulk call loads the parts for all shortcut documents and the selected
                ' fields, each passed as a comma-joined list.
                partCache = DatabaseProvider.Part.LoadByIdListFieldNameList(Enums.TableId.File, String.Join(",", nodeIds.ToArray), String.Join(",", namesOfFields.ToArray))

                ' Filling the cache before the reader loop lets each row's
                ' FillCustomColumnsProperties read parts without loading them again.
                extractorCache.InitializePartCache(partCache)

            End If

            Dim sortingColumnSortingPattern As String = ""
            Dim sortingColumnIsNumeric As Boolean = False

            ' Without a sorting column, the query gets an empty pattern and FillProperties gets
            ' False for the numeric flag.
            If (sortingColumn IsNot Nothing) Then
                sortingColumnSortingPattern = sortingColumn.ValuePattern
                sortingColumnIsNumeric = sortingColumn.IsNumeric
            End If


            Dim dr As OrganizationHierachy_LoadDocumentShortCutsByParent = Nothing
            Try
                dr = New OrganizationHierachy_LoadDocumentShortCutsByParent(OrganizationHierachy_LoadDocumentShortCutsByParent_DR(parentId, parentType, documentViewId, emailGroupName, emailGroup, loadItemsForEmailGroup, sortingColumnSortingPattern))

                Dim monthFilter As Enums.EmailGroupDatePeriod = Enums.EmailGroupDatePeriod.Undefined

                ' A SentDate group name is split on semicolons, and only a name with exactly three
                ' non-empty parts sets a month filter from the third part. Two or four parts leave
                ' the filter Undefined, so no rows are dropped.
                If (emailGroup = Enums.EmailGroupType.SentDate) Then
                    Dim items As String() = emailGroupName.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                    If (items.Count() = 3) Then
                        monthFilter = CType(items(2), Enums.EmailGroupDatePeriod)
                    End If

                End If

                ' Both dates are declared once outside the loop and handed to each
                ' DateToEmailGroupDatePeriod call.
                Dim datePeriodStart As New Date
                Dim datePeriodEnd As New Date

                Do While dr.Read()


                    Dim emailGroupItem As New Model.HierachyItems.Organization.Document(DatabaseProvider)

                    FillProperties(emailGroupItem, dr, emailGroup, sortingColumnIsNumeric)

                    ' A row whose sent/received date maps to a different period is skipped before
                    ' custom columns or its agenda item are loaded.
                    If (emailGroup = Enums.EmailGroupType.SentDate AndAlso monthFilter <> Enums.EmailGroupDatePeriod.Undefined) Then
                        'exraktovanie maile na zaklade konkretneho mesiaca ktory ma v nadpise toho ricadku maila a uivatel na neho klikol

                        If (Functions.DateTime.DateToEmailGroupDatePeriod(emailGroupItem.EmailSentReceivedDate, datePeriodStart, datePeriodEnd) <> monthFilter) Then
                            Continue Do
                        End If

                    End If

                    emailGroupItem.IsShortCut = True
                    emailGroupItem.ParentType = parentType
                    ' The virtual id and the expanded flag tie each document to the email group
                    ' item built in the pre-stage.
                    emailGroupItem.EmailGroupVirtualId = emailGroupVirtualId
                    emailGroupItem.ParentEmailGroupExpanded = parentEmailGroupExpanded


                    FillCustomColumnsProperties(emailGroupItem, Nothing, Nothing, Nothing, columns, fieldNameTypes, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, extractorCache, DatabaseProvider, metaFieldList, builtInFieldList, useExistingCustomData)

                    If (emailGroupItem.AgendaItemId > 0) Then
                        emailGroupItem.AgendaItem() = DatabaseProvider.AgendaItem.LoadById(emailGroupItem.AgendaItemId)
                    End If

                    hierarchyItems.Add(emailGroupItem)

                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try


            ' Loads for an email group keep the reader's order. Every other load is sorted here.
            If (emailGroup = Enums.EmailGroupType.Undefined) Then
                hierarchyItems.SortingType = Me.SortingType

                Dim sortOrder As ComponentModel.ListSortDirection
                sortOrder = ComponentModel.ListSortDirection.Ascending

                ' Folder parents take the folder's own stored sort order, and other parent types
                ' stay ascending.
                If (parentType = Enums.NodeType.Folder) Then
                    sortOrder = Model.File.GetSortingOrder(Me.DatabaseProvider, parentId)
                End If

                ' A sorting column takes priority over sortOrder. Items are sorted by SortingHash,
                ' ascending only when the column's mode is Asc and descending for any other mode.
                If (sortingColumn IsNot Nothing) Then
                    Dim sortDirection As ComponentModel.ListSortDirection = ComponentModel.ListSortDirection.Ascending
                    If (sortingColumn.Sorting = Enums.SortMode.Asc) Then
                        sortDirection = ComponentModel.ListSortDirection.Ascending
                    Else
                        sortDirection = ComponentModel.ListSortDirection.Descending
                    End If

                    hierarchyItems.Sort("SortingHash", sortDirection)
                Else
                    hierarchyItems.Sort("DisplayName", sortOrder)
                End If
            End If
            Return hierarchyItems
        End Function

        ''' <summary>
        ''' Converts the favourite folders under parentId that belong to the provider's current user
        ''' into tree items. A Nothing result from the load gives an empty list.
        ''' </summary>
        Private Function LoadFavouriteFoldesByParent(parentId As Integer) As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)
            Dim favouriteFoldersList As New GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

            Dim favouriteFolders As GartaNiaObjectList(Of Model.Favourites.FavouriteFolder) = Model.Favourites.FavouriteFolder.LoadByParentId(Me.Provider, parentId, Me.Provider.UserId, False)

            If (favouriteFolders IsNot Nothing) Then


                For Each favouriteFolder As Model.Favourites.FavouriteFolder In favouriteFolders

                    Dim item As New Model.HierachyItems.Organization.FavouriteFolder(Me.Provider)

                    item.TableId = favouriteFolder.TableId
                    item.DisplayName = favouriteFolder.Name

                    item.Id = favouriteFolder.FavouriteFolderId

                    item.ParentId = favouriteFolder.ParentId
                    item.Type = Enums.NodeType.FavouriteFolder

                    item.CreatedBy_Id = favouriteFolder.UserId
                    item.CreatedBy_Name = favouriteFolder.CreatedBy_DisplayName

                    ' Folders at the root, where parentId is 0, keep the item's default
                    ' ParentType, and nested folders point to a FavouriteFolder parent.
                    If (parentId <> 0) Then
                        item.ParentType = Enums.NodeType.FavouriteFolder
                    End If
                    favouriteFoldersList.Add(item)
                Next
            End If


            Return favouriteFoldersList
        End Function

#End Region

    End Class
End Namespace
