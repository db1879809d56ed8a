' Runs the organization-wide search through the OrganizationHierachy_Search stored procedure and
' turns its rows into Document, File, FileFolder and OrganizationalUnitFolder items, and also
' holds the copy routines that fill File items from tree-view and discarding-archive row readers.
' DoSearch builds the command from the Search object and the caller's id strings, reads rows
' through PerformSearch_Wrapper, and hands each row to the FillProperties overload chosen by its
' table id. It may then add explorer-column values and sort by display name. The returned list
' starts with a timing entry rather than a real result, and the search's MoreResultsPresent flag
' is set from an output parameter. The FillProperties overloads copy reader columns, resolve user
' names through UserInformation.LoadById and build display names through OUItemNameFormatter.
#Region " Imports "

Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.ComponentModel

#End Region

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region " Search "

        ''' <summary>
        ''' Returns the matching items with an extra timing entry at index 0, so callers must skip
        ''' the first element to get real results. The four id strings go to the procedure
        ''' unchanged. The explorer, field and metadata arguments are only used in the
        ''' custom-property step after all rows are read.
        ''' </summary>
        Public Overloads Function DoSearch(search As GartaNia.Fundamentals.Model.Search, documentIdString As String, fileIdString As String, fileFolderIdString As String, ouFolderIDString As String, onlyBuiltInFieldsPresent As Boolean, fieldNameTypeDictionary As Dictionary(Of String, BaseFieldType), explorerColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), explorerViewRowCount As Integer, metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), builtInFieldList As GartaNiaObjectList(Of BuiltInField)) As GartaNiaObjectList(Of HierarchyItem)

            Dim reWriteQuery As String = String.Empty

            ' A permission query is built only when documents or files are searched and the
            ' database reports that it uses one. In every other case an empty string is sent as
            ' @PermissionQuery.
            If (search.SearchDocuments OrElse search.SearchFiles) AndAlso GartaNia.Fundamentals.Model.Providers.Database.Search.UsePermissionQuery(DatabaseProvider) Then
                reWriteQuery = GartaNia.Fundamentals.Model.Providers.Database.Search.GetPermissionQuery(DatabaseProvider)
            Else
                reWriteQuery = String.Empty
            End If

            Dim result As New GartaNiaObjectList(Of HierarchyItem)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)

            ' Searches can be slow, so the command uses the provider's heavy timeout instead of
            ' the default command timeout.
            Dim cmd As New SqlCommand("OrganizationHierachy_Search", conn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandTimeout = DatabaseProvider.HeavySqlCommandTimeoutSeconds
            ' A size of -1 makes these parameters nvarchar(max), so id lists of any length are
            ' passed without truncation.
            cmd.Parameters.Add("@DocumentIdString", SqlDbType.NVarChar, -1).Value = documentIdString
            cmd.Parameters.Add("@FileIdString", SqlDbType.NVarChar, -1).Value = fileIdString
            cmd.Parameters.Add("@FileFolderIdString", SqlDbType.NVarChar, -1).Value = fileFolderIdString
            cmd.Parameters.Add("@OUFolderIdString", SqlDbType.NVarChar, -1).Value = ouFolderIDString
            cmd.Parameters.Add("@Action", SqlDbType.Int).Value = search.Action
            cmd.Parameters.Add("@SearchDocuments", SqlDbType.Bit).Value = search.SearchDocuments
            ' Searching document and file notes is switched off here, whatever the Search object
            ' holds.
            cmd.Parameters.Add("@SearchDocumentNotes", SqlDbType.Bit).Value = 0
            cmd.Parameters.Add("@SearchFileNotes", SqlDbType.Bit).Value = 0
            cmd.Parameters.Add("@SearchFiles", SqlDbType.Bit).Value = search.SearchFiles
            cmd.Parameters.Add("@SearchFileFolders", SqlDbType.Bit).Value = search.SearchFileFolders
            cmd.Parameters.Add("@SearchOuFolders", SqlDbType.Bit).Value = search.SearchOuFolders
            ' The procedure sorts by ActualSorting. The later client-side re-sort checks
            ' search.Sorting instead.
            cmd.Parameters.Add("@sorting", SqlDbType.Int).Value = search.ActualSorting
            cmd.Parameters.Add("@Phonetic", SqlDbType.Bit).Value = search.Phonetic
            cmd.Parameters.Add("@SearchDrafts", SqlDbType.Bit).Value = search.SearchDrafts
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.Parameters.Add("@NodeId", SqlDbType.Int).Value = search.StartInNodeId
            cmd.Parameters.Add("@NodeType", SqlDbType.Int).Value = search.StartInNodeType
            cmd.Parameters.Add("@ProfileDocumentId", SqlDbType.Int).Value = search.ProfileDocumentId
            cmd.Parameters.Add("@ProfileReturnSelf", SqlDbType.Bit).Value = False

            ' These output values can only be read after the data reader is closed, which is why
            ' the finally block closes the reader before it reads them.
            cmd.Parameters.Add("@DocumentsFound", SqlDbType.Int).Direction = ParameterDirection.Output
            cmd.Parameters.Add("@FilesFound", SqlDbType.Int).Direction = ParameterDirection.Output
            cmd.Parameters.Add("@FileFoldersFound", SqlDbType.Int).Direction = ParameterDirection.Output
            cmd.Parameters.Add("@OuFoldersFound", SqlDbType.Int).Direction = ParameterDirection.Output
            cmd.Parameters.Add("@MoreResultsPresent", SqlDbType.Bit).Direction = ParameterDirection.Output

            ' The full-text query and the synonym query are both built from the Search object by
            ' the shared Search helpers.
            cmd.Parameters.Add("@query", SqlDbType.NVarChar).Value = GartaNia.Fundamentals.Model.Providers.Database.Search.GetSearchQuery(DatabaseProvider, search)
            cmd.Parameters.Add("@SynonymQuery", SqlDbType.NVarChar).Value = GartaNia.Fundamentals.Model.Providers.Database.Search.GetSearchSynonymQuery(DatabaseProvider, search)
            cmd.Parameters.Add("@EngineTime", SqlDbType.DateTime).Direction = ParameterDirection.Output
            cmd.Parameters.Add("@SearchPreferences", SqlDbType.NVarChar).Value = search.SearchPreferences.ToXmlString()

            ' Without a filter, @Geometry is not added to the command at all.
            If search.SearchFilter IsNot Nothing Then
                cmd.Parameters.Add("@Geometry", SqlDbType.NVarChar).Value = search.SearchFilter.GeometryQuery()
            End If

            cmd.Parameters.Add("@PermissionQuery", SqlDbType.NVarChar).Value = reWriteQuery

            ' The connection is opened here because ExecuteReader needs an open connection.
            ' CommandBehavior.CloseConnection then makes closing the reader close the connection
            ' too.
            cmd.Connection.Open()
            Dim reader As PerformSearch_Wrapper
            ' Set only after all rows are read and sorted. The finally block uses it to decide
            ' whether the output parameters are valid to read.
            Dim searchCompleted As Boolean = False

            Try
                Dim documentIdList As New List(Of Integer)
                Dim resultKey As String = String.Empty

                ' The shared field cache is emptied at the start of each search, so entries from
                ' an earlier call are not carried into this one.
                FieldsCashe.Clear()

                Dim startTime As Date = Date.Now
                reader = New PerformSearch_Wrapper(cmd.ExecuteReader(CommandBehavior.CloseConnection))
                Dim endTime As Date = Date.Now
                ' Ticks are 100-nanosecond units, so integer division by 10000 gives whole
                ' milliseconds. For example, 8,500,000 ticks gives 850 ms. This covers only the
                ' ExecuteReader call, which includes the procedure's run until its first result is
                ' returned.
                Dim interval As Long = (endTime.Ticks - startTime.Ticks) \ 10000
                ' A Document object is used only as a carrier for the timing. Its DisplayName
                ' holds the milliseconds as text until the finally block rewrites it.
                Dim timingItem As HierarchyItem = New Organization.Document(Provider)
                timingItem.DisplayName = interval.ToString()
                Dim fieldExtractionCache As GartaNia.Fundamentals.Model.FieldExtractorCache = Nothing

                Dim sortingDateTime As DateTime = DateTime.Now

                Dim sortingKeySetting As SettingDropDownItemNew

                While reader.Read()
                    Dim item As HierarchyItem
                    resultKey = String.Empty

                    ' Every row must come from one of the four tables. Any other table id stops
                    ' the whole search with an exception.
                    Select Case CType(reader.tableid, TableId)
                        Case TableId.Documents
                            item = New Organization.Document(Provider)
                            ' The item is created before this check but is discarded when the
                            ' document id was already seen, so each document appears once. Rows
                            ' for files and folders are not checked for duplicates.
                            If documentIdList.Contains(reader.recordid) Then Continue While
                            FillProperties(CType(item, Organization.Document), reader)
                            documentIdList.Add(reader.recordid)
                        Case TableId.Files
                            item = New Organization.File(Provider)
                            FillProperties(CType(item, Organization.File), reader)
                        Case TableId.FileFolder
                            item = New Organization.FileFolder(Provider)
                            FillProperties(CType(item, Organization.FileFolder), reader)
                        Case TableId.OuFolder
                            item = New Organization.OrganizationalUnitFolder(Provider)
                            FillProperties(CType(item, Organization.OrganizationalUnitFolder), reader)
                        Case Else
                            Throw New Exception("The returned table id is not document or file or file folder")
                    End Select

                    result.Add(item)
                End While

                ' Custom column values are filled only when the explorer shows columns. The async
                ' work is waited on synchronously, so DoSearch does not return until it finishes.
                If explorerColumns IsNot Nothing AndAlso explorerColumns.Count > 0 Then
                    SearchResultsCustomPropertiesRunAsync(result, search, explorerColumns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, metaFieldList, builtInFieldList, fieldExtractionCache).GetAwaiter().GetResult()
                End If

                Dim elapsedTime As TimeSpan = DateTime.Now - sortingDateTime

                ' The sorting logic is read from the user's setting on every search.
                sortingKeySetting = CType(GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(DatabaseProvider, SettingEnum.OrganizationSortingLogicType), DropDownValueNew)(TypeSetting.UserSetting)

                ' Only the alphanumeric setting combined with a title sort leads to a re-sort
                ' here. Every other combination keeps the order in which the procedure returned
                ' the rows.
                If sortingKeySetting = SettingDropDownItemNew.OrganizationSortingLogic_Alphanumeric Then
                    If search.Sorting = SearchSorting.Title_Asc Then
                        result.SortingType = sortingKeySetting
                        result.Sort("DisplayName", ListSortDirection.Ascending)
                    End If
                    If search.Sorting = SearchSorting.Title_Desc Then
                        result.SortingType = sortingKeySetting
                        result.Sort("DisplayName", ListSortDirection.Descending)
                    End If
                End If

                ' The timing entry is inserted after sorting so it always stays at index 0 and
                ' never mixes in with the sorted results.
                result.Insert(0, timingItem)
                searchCompleted = True
            Catch ex As Exception
                If reader IsNot Nothing Then
                    reader.Close()
                End If

                Throw New Exception(ex.Message)
            Finally
                ' Closing the reader also closes the connection because of CloseConnection. The
                ' explicit conn.Close covers the case where ExecuteReader failed and no reader
                ' exists.
                If reader IsNot Nothing Then
                    reader.Close()
                End If
                conn.Close()

                ' Output parameters are read only after a completed search. After a failure they
                ' may hold no value and CDate or CBool would throw.
                If searchCompleted Then
                    Dim endTime As Date = CDate(cmd.Parameters("@EngineTime").Value)

                    ' Only the minute, second and millisecond parts of @EngineTime are combined,
                    ' so hours and the date are ignored. For example, 00:00:01.250 gives 1000 +
                    ' 250 = 1250 ms.
                    Dim engingeTimeMiliSeconds As Long = endTime.Millisecond + (endTime.Second * 1000L) + (endTime.Minute * 60L * 1000L)

                    If result IsNot Nothing AndAlso result.Count > 0 Then
                        ' result(0) is the timing entry, whose DisplayName still holds the
                        ' ExecuteReader milliseconds. Subtracting the engine time leaves the
                        ' remaining overhead. For example, 1400 - 1250 = 150, so the DisplayName
                        ' becomes "150,1250".
                        Dim totalTime As Long = Long.Parse(result(0).DisplayName) - engingeTimeMiliSeconds

                        result(0).DisplayName = totalTime.ToString() & "," & engingeTimeMiliSeconds.ToString()
                    End If

                    'for later use when con and cmd are out of scope
                    search.MoreResultsPresent = CBool(cmd.Parameters("@MoreResultsPresent").Value)
                End If
            End Try

            ' Contains the timing entry followed by the found items. It is not returned when an
            ' exception is rethrown.
            Return result
        End Function
#End Region

#Region " Document "
        ''' <summary>
        ''' Empty override: asking this provider to reload an item does nothing.
        ''' </summary>
        Public Overrides Sub Reload(hierachyItem As HierachyItems.Organization.OrganizationItem)

        End Sub

        ''' <summary>
        ''' Empty override: asking this provider to reload an item's children does nothing.
        ''' </summary>
        Public Overrides Sub ReloadChildren(hierachyItem As HierachyItems.Organization.OrganizationItem)

        End Sub

        ''' <summary>
        ''' Copies one search row into a Document. For each of the checked-out, creator, editor,
        ''' publisher and deleter user ids, it makes a separate UserInformation.LoadById call per
        ''' row, passing the row's stored name as the fallback where there is one.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Organization.Document, dr As PerformSearch_Wrapper)
            With ObjectData
                .Id = dr.recordid
                .ParentId = dr.parentid
                .ParentType = CType(dr.NodeType, NodeType)
                .DisplayName = dr.DisplayName
                .CheckedOutToId = dr.CheckOutTo
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.Document
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                ' Built from the two numbers, so major 2 and minor 5 give "2.5".
                .Version = dr.MajorVersion.ToString & "." & dr.MinorVersion.ToString
                .Number = dr.Number
                .IsOffline = dr.IsOffline
                ' The row's offline state is used only when the row marks the document offline.
                ' Otherwise the state is forced to NotSet, whatever the column holds.
                If .IsOffline Then
                    .OfflineState = CType(dr.OfflineState, OfflineState)
                Else
                    .OfflineState = OfflineState.NotSet
                End If

                .Extension = dr.Extension
                .FileId = dr.FileId
                .Link = dr.Link
                .LinkType = CType(dr.LinkType, LinkType)
                .HasNotes = dr.hasNotes
                .TasksCount = dr.tasksCount
                ' The summary shows the description when there is one and falls back to the
                ' summary column only when the description is null or empty.
                If String.IsNullOrEmpty(dr.Description) = True Then
                    .Summary = dr.summary
                Else
                    .Summary = dr.Description
                End If
                .Relevance = dr.score
                .FileSize = dr.fileSize
                .Status = dr.status
                .CustomData = dr.customData
                .DocumentTypeName = dr.documentTypeName
                .Description = dr.Description
                .DocumentTypeId = dr.TypeId
                .Published = dr.published
                .PublishedBy = dr.publishedBy
                ' The publisher's name is looked up only for a positive id. Otherwise
                ' PublishedBy_Name is left as the new object has it.
                If dr.publishedBy > 0 Then
                    .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.publishedBy, dr.publishedBy_Name).DisplayName
                End If
                .CheckOutDate = dr.CheckOutDate

                .DocumentType = CType(dr.DocumentType, Enums.DocumentType)
                .StatusId = dr.DocumentStatus
                ' Becomes true when the row counts at least one letter-merge shortcut.
                .IsUsedAsLetterMergeSource = (dr.LetterMergeShortCuts > 0)
                .OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
                .HasShortcut = dr.HasShortcut
                .IsInFavourites = dr.IsInFavourites
                .ArchivingAction = dr.ArchivingAction
                .DocumentProjectNumber = dr.DocumentProjectNumber
                .DocumentProjectTitle = dr.DocumentProjectTitle
                .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                .TemplateVersion = dr.TemplateVersion
                .ReadOnlyExtension = dr.ReadOnlyExtension

                'New from 20130924
                .TypeName = dr.documentTypeName

                .Attachments = dr.Attachments

                'Identity
                .IdentityValue = dr.Identity

                'Permission Root
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected

                .DocumentIsBeingEditedNow = dr.DocumentIsBeingEditedNow

                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked

                .Discussed = dr.Discussed
                .PublicAccess = CType(dr.PublicAccess, PublicAccess)

                .LatestActiveVersion_Description = dr.LatestActiveVersion_Description
                .DocumentDirection = CType(dr.DocumentDirection, Enums.DocumentDirection)
                .PACReferenceId = dr.PACReferenceId

                .LatestActiveVersion_Approved = dr.LatestActiveVersion_Approved

                .HasAttachment = dr.HasAttachment

                'From version 20170111.1 on
                .IsInProcessSigning = dr.IsInProcessSigning
                .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                .CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)

                'From version 20190314.1 on
                .AgendaItemId = dr.AgendaItemId
                ' The agenda item is loaded only when the id is positive, which costs an extra
                ' lookup per such row.
                If .AgendaItemId > 0 Then
                    .AgendaItem(False) = AgendaItem.LoadById(Provider, .AgendaItemId)
                End If

                'From version 20201229.1
                .DateTaken = dr.DateTaken

                .Deleted = dr.Deleted

                .AutomaticDiscardingState = dr.AutomaticDiscardingState
                .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                .AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
                .AutomaticDiscardedDate = dr.AutomaticDiscardedDate
                .UseAsSource = dr.UseAsSource

                .DeletedDate = dr.DeletedDate
                ' DeletedBy is loaded with an empty fallback name. DeletedBy_Name is filled by a
                ' second lookup that passes the row's stored name as the fallback.
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, "")
                .DeletedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, dr.DeletedBy_Name).DisplayName
            End With
        End Sub
        ''' <summary>
        ''' Copies one search row into a File item, with the same user-name lookups and
        ''' offline-state rule as the Document overload.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Organization.File, dr As PerformSearch_Wrapper)
            ' Convert DataRow to condensed information object
            With ObjectData
                .Id = dr.recordid
                .Type = NodeType.File
                .ParentId = dr.parentid
                .ParentType = CType(dr.NodeType, NodeType)
                .Number = dr.Number
                .DisplayName = dr.DisplayName
                ' Number must be assigned before this line because the formatter builds the name
                ' from the raw title, the number and the row's pattern.
                .DisplayName = OUItemNameFormatter.GetFileName(.DisplayName, .Number, dr.DisplayNamePattern)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .IsOffline = dr.IsOffline
                If .IsOffline Then
                    .OfflineState = CType(dr.OfflineState, OfflineState)
                Else
                    .OfflineState = OfflineState.NotSet
                End If

                .HasNotes = dr.hasNotes
                .TasksCount = dr.tasksCount
                .Summary = dr.summary
                .Relevance = dr.score
                .Status = dr.status
                .StatusId = dr.StatusFile
                .CustomData = dr.customData
                .Description = dr.Description
                .TypeName = dr.FileTypeName
                .FileTypeId = dr.TypeId
                .HasShortcut = dr.HasShortcut
                .IsInFavourites = dr.IsInFavourites
                .HasWebPage = dr.HasWebPage
                .ArchivingAction = dr.ArchivingAction
                .IdentityValue = dr.Identity
                'Permission Root
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .PublicAccess = CType(dr.PublicAccess, PublicAccess)
                .PACReferenceId = dr.PACReferenceId

                .Locked = dr.Locked

                .ParentFileNumber = dr.ParentFileNumber
                .ParentFileTitle = dr.ParentFileTitle

                .AutomaticDiscardingState = dr.AutomaticDiscardingState
                .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                .AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
                .AutomaticDiscardedDate = dr.AutomaticDiscardedDate
            End With
        End Sub
#End Region

#Region " Tree view "
        ''' <summary>
        ''' Fills a File that is shown as a shortcut under another node. ShortCutParentId and
        ''' ShortCutParentType point to where the shortcut sits, while ParentId and ParentType point
        ''' to where the file itself lives.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Organization.File, dr As OrganizationHierachy_LoadFileShortCutsByParent, numericSorting As Boolean)
            ' Convert DataRow to condensed information object
            With ObjectData
                .Id = dr.FileID
                .Title = dr.Title
                .DisplayName = OUItemNameFormatter.GetFileName(dr.Title, dr.Number, dr.DisplayNamePattern)
                .DisplayNamePattern = dr.DisplayNamePattern
                .ShortCutParentId = dr.ShortCutRefNodeId
                .ShortCutParentType = CType(dr.ShortCutNodeType, NodeType)
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, NodeType)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.FileShortcut
                .Summary = dr.Summary
                .TypeName = dr.TypeName
                .FileTypeId = dr.FileTypeId
                .SynchronizeSource = dr.SynchronizeSource
                .TasksCount = dr.TasksCount
                .HasNotes = dr.HasNotes
                .IsInFavourites = dr.IsInFavourites
                .IsOffline = dr.IsOffline
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, OfflineState)
                Else
                    .OfflineState = OfflineState.NotSet
                End If
                .Number = dr.Number
                .Description = dr.Description
                .StatusId = dr.StatusId
                .Status = dr.Status
                .CustomData = dr.CustomData
                .HasWebPage = dr.HasWebPage
                'Permission Root
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = CType(dr.PermissionRootTableId, TableId)
                .PermissionsDisconnected = dr.PermissionsDisconnected

                .ArchivingAction = dr.ArchivingAction

                .CustomIconId = dr.CustomIconId

                .HasAgendaFolder = dr.HasAgendaFolder

                .PACReferenceId = dr.PACReferenceId

                .Locked = dr.Locked

                .SortingHash = dr.SortingKey
                ' With numeric sorting the key is parsed with the current culture's number format,
                ' and any key that does not parse becomes 0.0. For example, "12" gives 12.0, while
                ' "A7" gives 0.0 and sorts together with real zeros.
                If Not numericSorting Then
                    .SortingHash = dr.SortingKey
                Else
                    Dim sortingKeyAsNumber As Double = 0.0F
                    If Double.TryParse(dr.SortingKey, sortingKeyAsNumber) Then
                        .SortingHash = sortingKeyAsNumber
                    Else
                        .SortingHash = 0.0
                    End If
                End If

                .ParentFileNumber = dr.ParentFileNumber
                .ParentFileTitle = dr.ParentFileTitle
                .RowArgbBackgroundColor = dr.RowArgbBackgroundColor
            End With
        End Sub

        ''' <summary>
        ''' Fills a File listed directly under a parent. fileNamePatternSetting is passed to the
        ''' formatter as an extra pattern on top of the row's own DisplayNamePattern.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Organization.File, dr As OrganizationHierachy_LoadFilesByParent, numericSorting As Boolean, fileNamePatternSetting As String, parentType As NodeType)
            ' Convert DataRow to condensed information object
            With ObjectData
                .Id = dr.FileID
                .Title = dr.Title
                .FileId = dr.FileFileID
                .DisplayName = OUItemNameFormatter.GetFileName(dr.Title, dr.Number, dr.DisplayNamePattern, fileNamePatternSetting)
                .DisplayNamePattern = dr.DisplayNamePattern
                .Number = dr.Number
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, NodeType)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.File
                ' Under an InOutView parent, the summary is replaced by the file's path, computed
                ' separately for each row, instead of the stored summary column.
                If parentType = NodeType.InOutView Then
                    .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(Provider, .Id, .Type, True, True)
                Else
                    .Summary = dr.Summary
                End If
                .IsOffline = dr.IsOffline
                .TypeName = dr.TypeName

                .HasNotes = dr.HasNotes

                .FileTypeId = dr.FileTypeId
                .TasksCount = dr.TasksCount
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, OfflineState)
                Else
                    .OfflineState = OfflineState.NotSet
                End If

                ' The numeric status id comes from the Status column, and the status text comes
                ' from StatusName.
                .StatusId = dr.Status
                .Status = dr.StatusName
                .SynchronizeSource = dr.SynchronizeSource
                .Description = dr.Description
                .CustomData = dr.CustomData
                .HasShortcut = dr.HasShortcut
                .IsInFavourites = dr.IsInFavourites
                .HasWebPage = dr.HasWebPage
                .HasChilds = dr.HasChilds
                'Permission Root
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = CType(dr.PermissionRootTableId, TableId)
                .PermissionsDisconnected = dr.PermissionsDisconnected

                .IdentityValue = dr.IdentityValue
                .IdentityType = dr.IdentityType

                .FinishDate = dr.FinishDate
                .ArchivingAction = dr.ArchivingAction

                .CustomIconId = dr.CustomIconId

                .PublicAccess = CType(dr.PublicAccess, PublicAccess)
                .PACReferenceId = dr.PACReferenceId

                .HasAgendaFolder = dr.HasAgendaFolder

                .Locked = dr.Locked

                ' Uses the same rule as the shortcut overload: keys that do not parse become 0.0
                ' in numeric mode.
                If Not numericSorting Then
                    .SortingHash = dr.SortingKey
                Else
                    Dim sortingKeyAsNumber As Double = 0.0F
                    If Double.TryParse(dr.SortingKey, sortingKeyAsNumber) Then
                        .SortingHash = sortingKeyAsNumber
                    Else
                        .SortingHash = 0.0
                    End If
                End If

                .ParentFileNumber = dr.ParentFileNumber
                .ParentFileTitle = dr.ParentFileTitle
                .RowArgbBackgroundColor = dr.RowArgbBackgroundColor
            End With
        End Sub

        ''' <summary>
        ''' Fills a File for the automatic-discarding archive view.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As HierachyItems.Organization.File, dr As OrganizationHierachy_LoadAutomaticDiscardingArchieveFilesByParent)
            With ObjectData
                .Id = dr.FileID
                .FileId = dr.FileFileID
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, NodeType)
                .Title = dr.Title
                .DisplayNamePattern = dr.DisplayNamePattern
                .Number = dr.Number
                ' Title, Number and DisplayNamePattern are assigned just above because the
                ' formatter reads them from the object.
                .DisplayName = OUItemNameFormatter.GetFileName(.Title, .Number, .DisplayNamePattern)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.File
                .AutomaticDiscardingState = dr.AutomaticDiscardingState
                .AutomaticDiscardingConflict = dr.AutomaticDiscardingConflict
                .HasSubFiles = dr.HasSubFiles
                ' Discarded is not assigned in this method, so its current value on the object
                ' decides the branch.
                If .Discarded OrElse .AutomaticDiscardingConflict Then
                    .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, NodeType.File, False, False)
                    ' The path is cut up to and including the first backslash. Then the last
                    ' segment is dropped at most twice, each time only while a backslash remains
                    ' past position 0. For example, "Root\Area\Sub\File 12" becomes "Area\Sub\File
                    ' 12", then "Area\Sub", then "Area". When a path has no backslash, IndexOf
                    ' returns -1 and the string stays whole.
                    .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
                    If .Summary.LastIndexOf("\") > 0 Then
                        .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                    End If
                    If .Summary.LastIndexOf("\") > 0 Then
                        .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                    End If
                Else
                    .Summary = dr.Summary
                End If
                .IsOffline = dr.IsOffline
                .TypeName = dr.TypeName
                .HasNotes = dr.HasNotes
                .FileTypeId = dr.FileTypeId
                .TasksCount = dr.TasksCount
                ' The offline state comes from FullOffline only for offline files. Otherwise it is
                ' NotSet.
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, OfflineState)
                Else
                    .OfflineState = OfflineState.NotSet
                End If

                ' Status columns are mapped as in the LoadFilesByParent overload: the id comes
                ' from Status and the text comes from StatusName.
                .StatusId = dr.Status
                .Status = dr.StatusName
                .SynchronizeSource = dr.SynchronizeSource
                .Description = dr.Description
                .CustomData = dr.CustomData
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                .AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
                .AutomaticDiscardedDate = dr.AutomaticDiscardedDate
            End With
        End Sub

#End Region

    End Class
End Namespace
