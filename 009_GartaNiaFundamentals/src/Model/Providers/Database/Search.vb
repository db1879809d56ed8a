' Runs a full-text search through the "dtSearch_Search" stored procedure and turns each result row
' into a typed search result for a file, document, file folder or OU folder. PerformSearch fills
' the procedure's parameters with query strings built by GetSearchQuery, GetSearchSynonymQuery and
' the permission helpers. It then reads the rows through the nested PerformSearch_Wrapper, which
' resolves column ordinals by name and exposes one typed getter per column. The Shared helpers
' rewrite the user's text before it is joined with the filter, title and description parts: they
' collapse spaces, turn "#near N (a b)" into "a w/N b", quote words around separators and add
' phonetic marks. Several helpers change the Search object's SearchText, SearchPreferences and
' Phonetic in place, so the order in which they run changes the query that is sent.
Imports Microsoft.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Model.DtSearch
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting
Imports System.Linq

Namespace Model.Providers.Database
    ''' <summary>
    ''' Instance members get the connection string and user id through DatabaseProvider. The Shared
    ''' helpers work only on the strings and provider passed to them, so other code can call them
    ''' without an instance.
    ''' </summary>
    Public Class [Search]
        Inherits Providers.Search.Search
        ''' <summary>
        ''' Used by GetKey to wrap every letter of a word when building a placeholder key. Because
        ''' it contains a NUL character, a key can never equal a word that has no NUL in it.
        ''' PerformSearch also strips NUL characters from the words string it shows.
        ''' </summary>
        Public Const SEPARATOR As String = "@" & ChrW(0) & "@"
        Private Const UNKNOWN_NUMBER As Integer = -1

        ''' <summary>
        ''' The provider is stored by the base class. DatabaseProvider casts it back later, so it
        ''' must be the database Provider type or every instance member that touches the database
        ''' fails.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' DirectCast throws InvalidCastException when the base Provider is of another type. It
        ''' does not return Nothing.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

#Region "Overridden"

        ''' <summary>
        ''' Returns Nothing for every input, so callers get no list at all, not an empty one, and
        ''' must test for Nothing before iterating.
        ''' </summary>
        Public Overloads Overrides Function QuickSearch(SearchText As String, SearchDocuments As Boolean, SearchFiles As Boolean) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns a list whose first element is a timing-only FileSearchResult, followed by one
        ''' result per row in procedure order. Document rows are de-duplicated by record id. The
        ''' list is re-sorted by DisplayName only when the alphanumeric setting and a title sort
        ''' apply. As side effects, the search's MoreResultsPresent and PageCount are updated from
        ''' output parameters. GetSearchSynonymQuery may also rewrite the search's text and turn
        ''' Phonetic off. Any failure is rethrown as a plain Exception that carries only the
        ''' original message.
        ''' </summary>
        Public Overloads Overrides Function PerformSearch(search As Model.Search, documentIdString As String, fileIdString As String, fileFolderIdString As String, ouFolderIDString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResult)

            ' Declared outside the Try so that Catch and Finally can close the reader when it was
            ' created. Finally closes the connection directly when it was not.
            Dim dir As PerformSearch_Wrapper

            Dim retVal = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResult)
            ' The connection is not opened until the parameters are built. After that it is closed
            ' either through the reader, because CommandBehavior.CloseConnection is used, or
            ' directly in Finally.
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("dtSearch_Search", connection)

            command.CommandType = CommandType.StoredProcedure

            ' A size of -1 makes these nvarchar(max) parameters, so id lists of any length are
            ' sent unchanged.
            command.Parameters.Add("@DocumentIdString", SqlDbType.NVarChar, -1).Value = documentIdString
            command.Parameters.Add("@FileIdString", SqlDbType.NVarChar, -1).Value = fileIdString
            command.Parameters.Add("@FileFolderIdString", SqlDbType.NVarChar, -1).Value = fileFolderIdString
            command.Parameters.Add("@OUFolderIdString", SqlDbType.NVarChar, -1).Value = ouFolderIDString

            ' Most flags come straight from the search. The two note flags are always 0, so this
            ' method never asks the procedure for note matches.
            command.Parameters.Add("@Action", SqlDbType.Int).Value = search.Action
            command.Parameters.Add("@SearchDocuments", SqlDbType.Bit).Value = search.SearchDocuments
            command.Parameters.Add("@SearchDocumentNotes", SqlDbType.Bit).Value = 0
            command.Parameters.Add("@SearchFileNotes", SqlDbType.Bit).Value = 0
            command.Parameters.Add("@SearchFiles", SqlDbType.Bit).Value = search.SearchFiles
            command.Parameters.Add("@SearchFileFolders", SqlDbType.Bit).Value = search.SearchFileFolders
            command.Parameters.Add("@SearchOuFolders", SqlDbType.Bit).Value = search.SearchOuFolders
            command.Parameters.Add("@sorting", SqlDbType.Int).Value = search.Sorting
            command.Parameters.Add("@Phonetic", SqlDbType.Bit).Value = search.Phonetic
            command.Parameters.Add("@SearchDrafts", SqlDbType.Bit).Value = search.SearchDrafts
            ' CurrentPage and ItemsPerPage select the page. The procedure reports the page total
            ' back through @TotalPages, which is read only after the reader has finished.
            command.Parameters.Add("@PageNumber", SqlDbType.Int).Value = search.CurrentPage
            command.Parameters.Add("@PageSize", SqlDbType.Int).Value = CInt(search.ItemsPerPage)
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@NodeId", SqlDbType.Int).Value = search.StartInNodeId
            command.Parameters.Add("@NodeType", SqlDbType.Int).Value = search.StartInNodeType
            command.Parameters.Add("@ProfileDocumentId", SqlDbType.Int).Value = search.ProfileDocumentId
            ' Always False in this call, whatever the search holds.
            command.Parameters.Add("@ProfileReturnSelf", SqlDbType.Bit).Value = False

            ' Output parameter values are only available once the reader is closed. That is why
            ' they are read in Finally, after dir.Close().
            command.Parameters.Add("@DocumentsFound", SqlDbType.Int).Direction = ParameterDirection.Output
            command.Parameters.Add("@FilesFound", SqlDbType.Int).Direction = ParameterDirection.Output
            command.Parameters.Add("@FileFoldersFound", SqlDbType.Int).Direction = ParameterDirection.Output
            command.Parameters.Add("@OuFoldersFound", SqlDbType.Int).Direction = ParameterDirection.Output
            command.Parameters.Add("@TotalPages", SqlDbType.Int).Direction = ParameterDirection.Output

            ' The order of these two calls matters. GetSearchSynonymQuery runs after the main
            ' query is built, and through FixSearchForSynonymSearch it sets search.Phonetic to
            ' False and replaces words in the search text, title and description with synonym
            ' groups. Swapping the two calls would put the synonym-rewritten text into @query.
            ' @Phonetic already holds the value from before the rewrite.
            command.Parameters.Add("@query", SqlDbType.NVarChar).Value = GetSearchQuery(DatabaseProvider, search)
            command.Parameters.Add("@SynonymQuery", SqlDbType.NVarChar).Value = GetSearchSynonymQuery(DatabaseProvider, search)

            command.Parameters.Add("@MoreResultsPresent", SqlDbType.Bit).Direction = ParameterDirection.Output
            command.Parameters.Add("@EngineTime", SqlDbType.DateTime).Direction = ParameterDirection.Output

            ' SearchPreferences is dereferenced without a check here, and also in GetSearchQuery,
            ' so a search without preferences fails before the procedure runs.
            command.Parameters.Add("@SearchPreferences", SqlDbType.NVarChar).Value = search.SearchPreferences.ToXmlString()

            ' Without a filter, @Geometry is left out entirely rather than sent as NULL.
            If search.SearchFilter IsNot Nothing Then
                command.Parameters.Add("@Geometry", SqlDbType.NVarChar).Value = search.SearchFilter.GeometryQuery()
            End If

            ' A permission clause is built only for document searches, and only when
            ' UsePermissionQuery says so. That check opens its own connection and calls another
            ' stored procedure first. In every other case an empty string is sent.
            Dim permissionQuery = ""
            If search.SearchDocuments Then
                If UsePermissionQuery(DatabaseProvider) Then
                    permissionQuery = GetPermissionQuery(DatabaseProvider)
                Else
                    permissionQuery = String.Empty
                End If
            Else
                permissionQuery = String.Empty
            End If
            command.Parameters.Add("@PermissionQuery", SqlDbType.NVarChar).Value = permissionQuery


            ' From here on the connection must be closed on every path, which the Finally block
            ' does.
            command.Connection.Open()

            ' Set only after every row is read, the list is sorted and the timing entry is
            ' inserted. Finally reads output parameters and writes retVal(0) only when this flag
            ' is True. On failure those values may be missing and the list may be empty.
            Dim completed As Boolean = False
            Try
                Dim sqlResultIdList = New List(Of Integer)
                Dim recordString = String.Empty
                ' The elapsed time covers ExecuteReader only. For example, a difference of
                ' 25,000,000 ticks divided by 10,000 ticks per millisecond gives 2500 ms. Finally
                ' later subtracts the engine time from this figure.
                Dim started As DateTime = Date.Now()
                dir = New PerformSearch_Wrapper(command.ExecuteReader(CommandBehavior.CloseConnection))

                Dim finished As DateTime = Date.Now()
                ' This entry has no File. It only carries the timing figures, and later page and
                ' total counts. It is inserted at index 0 after sorting, so callers find the real
                ' results from index 1 on.
                Dim TimeResult = New FileSearchResult(Provider) With {
                    .SQLServerTime = (finished.Ticks - started.Ticks) \ TimeSpan.TicksPerMillisecond
                }

                ' Each row becomes one result, except document rows whose record id was already
                ' seen. Those rows are skipped before the common fields are set.
                While dir.Read()
                    recordString = String.Empty

                    Dim sr As GartaNia.Fundamentals.Model.SearchResult
                    ' A tableid that matches none of the four handled values reaches Case Else.
                    ' That throws, and the exception is rethrown by Catch.
                    Select Case CType(dir.tableid, TableId)
                        Case TableId.FILE
                            sr = New FileSearchResult(Provider)
                            ' The flag arguments are passed as they stand. When the file is found,
                            ' its HasNotes and HasTask flags are replaced by the row's values, so
                            ' they reflect the search result rather than the loaded record.
                            Dim foundFile = Provider.File.LoadById(dir.recordid, False, False, True, True, False, False)
                            If (foundFile IsNot Nothing) Then
                                foundFile.HasNotes = dir.HasNotes
                                foundFile.HasTask = dir.HasTasks
                            End If
                            CType(sr, FileSearchResult).File = foundFile

                            If CType(sr, FileSearchResult).File IsNot Nothing Then
                                ' The display name is built from the loaded file's title and
                                ' number and the row's DisplayNamePattern. When the file cannot be
                                ' loaded, the row's own displayname is used instead.
                                sr.DisplayName = HierachyItems.Organization.OUItemNameFormatter.GetFileName(foundFile.Title, foundFile.Number, dir.DisplayNamePattern)
                                foundFile.HasTask = dir.HasTasks
                            Else
                                sr.DisplayName = dir.displayname
                            End If
                        Case TableId.DOCUMENT

                            ' Document results are built from the row itself through
                            ' FillProperties, with no separate load. Files and folders, by
                            ' contrast, are loaded by id.
                            sr = New DocumentSearchResult(Provider)
                            sr.DisplayName = dir.displayname

                            Dim currentDocument = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                            ' The procedure can return the same document more than once. Only the
                            ' first row for a record id is kept; later ones skip the whole rest of
                            ' the loop body. For example, rows with ids 12, 12 and 15 yield two
                            ' document results. Only documents are de-duplicated this way.
                            If sqlResultIdList.Contains(dir.recordid) Then
                                Continue While
                            Else
                                FillProperties(currentDocument, dir)
                                sqlResultIdList.Add(currentDocument.Id)
                            End If

                            CType(sr, DocumentSearchResult).Document(True) = currentDocument
                            ' The preview and thumbnail lists are copied from the row as strings,
                            ' unchanged.
                            CType(sr, DocumentSearchResult).PathToPreviewList = dir.PathToPreviewList
                            CType(sr, DocumentSearchResult).PathToThumbnailList = dir.PathToThumbnailList

                        Case TableId.FILE_FOLDER
                            sr = New FileFolderSearchResult(Provider)
                            sr.DisplayName = dir.displayname
                            ' A folder that cannot be loaded leaves FileFolder as Nothing. The
                            ' result is still added, using the row's displayname.
                            CType(sr, FileFolderSearchResult).FileFolder = Provider.FileFolder.LoadById(dir.recordid, False)
                            If CType(sr, FileFolderSearchResult).FileFolder IsNot Nothing Then
                                CType(sr, FileFolderSearchResult).FileFolder.HasNotes = dir.HasNotes
                            End If
                        Case TableId.OU_FOLDER

                            sr = New OuFolderSearchResult(Provider)
                            sr.DisplayName = dir.displayname
                            ' Same pattern as for file folders: HasNotes is taken from the row
                            ' only when the folder was loaded.
                            CType(sr, OuFolderSearchResult).OuFolder = Provider.OUFolder.LoadById(dir.recordid, True)
                            If CType(sr, OuFolderSearchResult).OuFolder IsNot Nothing Then
                                CType(sr, OuFolderSearchResult).OuFolder.HasNotes = dir.HasNotes
                            End If
                        Case Else
                            ' Any table id other than file, document, file folder or OU folder
                            ' ends the whole search with this exception, despite the narrower
                            ' wording of the message.
                            Throw New Exception("The returned table id is not document or file")

                    End Select
                    ' Common fields
                    sr.RecordId = dir.recordid
                    ' These fields are set for every kind of result once the Select has produced
                    ' it. A skipped duplicate never reaches this point.
                    sr.LastEdited = dir.lastedited
                    sr.LastEditedById = dir.lasteditedBy
                    ' The third argument is a fixed literal here. In FillProperties the equivalent
                    ' calls pass the name column from the row.
                    sr.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dir.lasteditedBy, "SpeedIndex_Search doesn't return Name")
                    sr.Summary = dir.summary
                    sr.IsPublishedOnExternalSite = dir.IsPublishedOnExternalSite

                    'working with words
                    Dim beforeWords = dir.words
                    ' The words column is a comma-separated list. When its trimmed form does not
                    ' end with a comma, everything after the last comma is cut off. For example,
                    ' "alpha,beta,gam" becomes "alpha,beta,". With no comma at all, LastIndexOf
                    ' returns -1 and the string becomes empty.
                    If dir.words.Trim().EndsWith(",") = False Then
                        'need trim word name
                        beforeWords = beforeWords.Substring(0, beforeWords.LastIndexOf(",") + 1)
                    End If

                    ' Double quotes are removed before splitting, so "alpha","beta", yields the
                    ' pieces alpha, beta and a final empty piece.
                    Dim arrayNames = beforeWords.Replace("""", "").Split(","c)

                    Dim listNames = New List(Of String)
                    For i As Integer = 0 To arrayNames.Length - 1
                        ' Keeps the first copy of each piece and drops two kinds. The first is any
                        ' piece in which "!i" is followed by six or more digits anywhere, because
                        ' the regex is not anchored. The second is any piece that starts with "!i"
                        ' and is longer than five characters. For example, "!i12" is kept, while
                        ' "!i1234" and "x!i123456" are dropped.
                        If listNames.Contains(arrayNames(i)) = False AndAlso Regex.IsMatch(arrayNames(i), "\!i\d{5}\d+") = False AndAlso (arrayNames(i).StartsWith("!i") And arrayNames(i).Length > 5) = False Then
                            listNames.Add(arrayNames(i))
                        End If
                    Next

                    ' In VB the array bound is the upper index, so this array has one slot more
                    ' than listNames. That last slot stays Nothing, and String.Join renders it as
                    ' an empty entry followed by ", ". The final trimming relies on that trailing
                    ' separator.
                    Dim arrayNewNames = New String(listNames.Count) {}
                    Dim indexNames = 0
                    For Each name In listNames
                        arrayNewNames(indexNames) = name
                        indexNames += 1
                    Next


                    ' Worked example: from alpha, beta and an empty piece, the join gives "alpha,
                    ' beta, , ", trimming gives "alpha, beta, ,", the replace gives "alpha, beta,"
                    ' and the Substring gives "alpha, beta". With no pieces but the empty one, the
                    ' result is "," and then "".
                    sr.Words = String.Join(", ", arrayNewNames).Replace(ChrW(0), String.Empty).Trim().Replace(", ,", ",")
                    If sr.Words.Length > 0 Then
                        sr.Words = sr.Words.Substring(0, sr.Words.Length - 1)
                    End If

                    ' This is the page count left on the search by an earlier call. Finally
                    ' overwrites it with this call's @TotalPages whenever that output is not
                    ' DBNull.
                    sr.PageCount = search.PageCount

                    ' CInt rounds the Double score to the nearest integer, with halves going to
                    ' the even number. For example, 2.5 becomes 2 and 3.5 becomes 4.
                    sr.Relevance = CInt(dir.score)

                    retVal.Add(sr)

                End While

                'Sorting
                Dim sortingLogicValue = DirectCast(GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(DatabaseProvider, SettingEnum.System_Ordning_onsesSogning), DropDownValueNew)(TypeSetting.UserSetting)

                ' The list is re-sorted by DisplayName only when the user setting selects
                ' alphanumeric sorting and the search asks for a title sort, ascending or
                ' descending. In every other case the procedure's row order is kept. The sort runs
                ' before the timing entry is inserted, so that entry is never moved.
                If sortingLogicValue = SettingDropDownItemNew.OrganizationSortingLogic_Alphanumeric AndAlso search.Sorting = SearchSorting.Title_Asc Then
                    retVal.SortingType = sortingLogicValue
                    retVal.Sort("DisplayName", System.ComponentModel.ListSortDirection.Ascending)
                End If

                If sortingLogicValue = SettingDropDownItemNew.OrganizationSortingLogic_Alphanumeric AndAlso search.Sorting = SearchSorting.Title_Desc Then
                    retVal.SortingType = sortingLogicValue
                    retVal.Sort("DisplayName", System.ComponentModel.ListSortDirection.Descending)
                End If


                ' Inserted after sorting so that the timing entry always ends up first. Finally
                ' relies on it being at index 0.
                retVal.Insert(0, TimeResult)
                completed = True


            Catch ex As Exception
                ' The reader is closed here, and Finally closes it again. Callers then see a plain
                ' Exception that carries only the original message.
                If (dir IsNot Nothing) Then
                    dir.Close()
                End If

                Throw New Exception(ex.Message)
            Finally
                ' When the reader exists, closing it also closes the connection, because of
                ' CommandBehavior.CloseConnection. When ExecuteReader itself failed, the
                ' connection is closed directly.
                If (dir IsNot Nothing) Then dir.Close() Else connection.Close()
                If completed Then
                    ' Runs only after a complete read, when the reader is closed and output values
                    ' are available.
                    search.MoreResultsPresent = CBool(command.Parameters("@MoreResultsPresent").Value)
                    Dim engineTime As DateTime = CDate(command.Parameters("@EngineTime").Value)
                    ' Only the minute, second and millisecond parts of the returned DateTime are
                    ' used. For example, 00:01:02.345 gives 345 + 2000 + 60000 = 62345 ms, and any
                    ' hour part is ignored.
                    retVal(0).SearchEngineTime = engineTime.Millisecond + (engineTime.Second * 1000) + (engineTime.Minute * 60 * 1000)
                    ' The engine's share is taken out of the measured total. For example, 2500 ms
                    ' measured minus 1200 ms of engine time leaves 1300 ms, and the result is
                    ' negative if the engine time is larger.
                    retVal(0).SQLServerTime = retVal(0).SQLServerTime - retVal(0).SearchEngineTime

                    ' When @TotalPages is DBNull, the search's page count and every result's
                    ' TotalFound keep their earlier values.
                    If (Not TypeOf (command.Parameters("@TotalPages").Value) Is DBNull) Then

                        search.PageCount = CInt(command.Parameters("@TotalPages").Value)
                        ' The total is the sum of the four per-kind counts. For example, 3
                        ' documents, 1 file, 0 file folders and 2 OU folders give 6.
                        Dim totalResults = CInt(command.Parameters("@DocumentsFound").Value) + CInt(command.Parameters("@FilesFound").Value) + CInt(command.Parameters("@FileFoldersFound").Value) + CInt(command.Parameters("@OuFoldersFound").Value)
                        ' The timing entry at index 0 also gets the page count and total. An
                        ' exception from the TotalFound setter is ignored, so the remaining
                        ' entries are still updated.
                        For Each searchResult In retVal
                            searchResult.PageCount = search.PageCount
                            Try
                                searchResult.TotalFound = totalResults
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
            End Try

            Return retVal
        End Function

#End Region

#Region "Private"

        ''' <summary>
        ''' Copies the columns of the reader's current row onto a Document. The created-by,
        ''' last-edited-by and published-by display names each need a UserInformation lookup, and so
        ''' does a version's creator. A latest version and an agenda item are attached only when
        ''' their ids are positive. The row must be current, so this is called only from inside the
        ''' PerformSearch read loop.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Document, ByVal dr As PerformSearch_Wrapper)

            With ObjectData
                ' PerformSearch relies on Id being the row's recordid when it records the id for
                ' de-duplication.
                .Id = dr.recordid
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, NodeType)
                .FileId = dr.FileId
                .Title = dr.Title
                .DocumentTypeId = dr.DocumentTypeId
                .Guid = dr.GUID
                .CheckOutPath = dr.CheckOutPath
                .CheckOutToId = dr.CheckOutTo
                .DocumentStoreId = dr.DocumentStoreId
                .Deleted = dr.Deleted

                .Name = dr.Name
                .Extension = dr.Extension
                .CustomData = dr.CustomData


                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                ' .DisplayName is read straight off the lookup result, so LoadById must return an
                ' object here and for the other two user lookups.
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName

                .LastEdited = dr.lastedited
                .LastEditedBy = dr.lasteditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.lasteditedBy, dr.LastEditedBy_Name).DisplayName
                ' This is the time the row was read, not a value from the row.
                .LastUsed = Date.Now()


                .Type = CType(dr.Type, Enums.DocumentType)
                .TemplateId = dr.TemplateId
                .Summary = dr.summary
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = dr.PublishedBy_Name
                .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName

                ' Any non-zero integer counts as offline. OfflineState is copied further down only
                ' when this is True.
                .IsOffline = dr.IsOffline <> 0
                .Link = dr.Link
                .LinkType = CType(dr.LinkType, LinkType)

                ' With a version id of 0 or below, LatestVersion is not created and keeps whatever
                ' the new Document holds.
                If dr.DocumentVersionId > 0 Then
                    .LatestVersion = New GartaNia.Fundamentals.Model.DocumentVersion(DatabaseProvider)

                    With .LatestVersion
                        .Id = dr.DocumentVersionId
                        .Guid = dr.vGUID
                        .DocumentStoreId = dr.vDocumentStoreId
                        .Created = dr.vCreated
                        .CreatedById = dr.vCreatedBy
                        .CreatedByName = dr.vCreatedBy_Name
                        .CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.vCreatedBy, dr.vCreatedBy_Name)

                        .DocumentId = dr.RefDocumentId
                        .MajorVersion = dr.MajorVersion
                        .MinorVersion = dr.MinorVersion
                        .Active = dr.Active
                        .ActiveDraft = dr.ActiveDraft
                        .Path = dr.Path
                        .Description = dr.Description
                        .FileSize = dr.FileSize
                        .ImageSize = dr.ImageSize
                        .Length = dr.Length
                        ' Written through ObjectData.LatestVersion, which is the same object as
                        ' the inner With target.
                        ObjectData.LatestVersion.CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)
                    End With
                End If
                ' The document's own signing value is set from the same column whether or not a
                ' version was attached.
                ObjectData.CertifiedBySigning(False) = CType(dr.CertifiedBySigning, SigningEnums.SigningType)
                ObjectData.Locked = dr.Locked

                .ReadOnlyExtension = dr.ReadOnlyExtension
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .Status = dr.DocumentStatus
                .OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
                .HasNotes = dr.HasNotes
                .HasTasks = dr.HasTasks
                ' For documents that are not offline, OfflineState is left at the Document's
                ' default.
                If .IsOffline Then
                    .OfflineState = CType(dr.OfflineState, OfflineState)
                End If
                .HasShortcut = dr.HasShortcut
                .HasAttachment = dr.HasAttachment
                .AgendaItemId = dr.AgendaItemId
                ' A positive agenda item id causes an extra load of that item for each such
                ' document.
                If .AgendaItemId > 0 Then
                    .AgendaItem(False) = Global.GartaNia.Fundamentals.Model.Agenda.AgendaItem.LoadById(Provider, .AgendaItemId)
                End If
                .AutomaticDiscardingState = dr.AutomaticDiscardingState
                .UseAsSource = dr.UseAsSource
            End With

        End Sub

        ' Returns False for words that already start with a search operator, for "|" and for words containing only digits.
        ' For all other words a phonetic search mark may be added.
        Public Shared Function AddQuestionMarkNeeded(ByVal word As String) As Boolean
            ' A Nothing word would throw on this first StartsWith. ParseWords only calls this with
            ' non-empty pieces of a split string.
            If word.StartsWith("#") Then
                ' Already has phonetic search inserted buit not correctly completed. Do not add more phonetic chars sinces this would result in one word finding other instead of the originally serached weord.
                Return False
            ElseIf word.StartsWith("/") Then
                ' Wild card on end of word
                Return False
            ElseIf word.StartsWith("-") Then
                ' Excluded search word
                Return False
            ElseIf word.ToLower().StartsWith("#near") Then
                Return False
            ElseIf word = "|" Then
                Return False
            ElseIf (Not String.IsNullOrEmpty(word)) AndAlso word.All(Function(c) Char.IsDigit(c)) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' The mark goes after a leading "+" or "(", so the operator or bracket stays first. For
        ''' example, with "?": "+house" becomes "+?house", "(house" becomes "(?house" and "house"
        ''' becomes "?house". A Nothing word throws.
        ''' </summary>
        Public Shared Function AddDelimiterMark(ByVal word As String, ByVal delimiter As String) As String
            Dim wordToReturn As String = String.Empty
            If (word.StartsWith("+") OrElse word.StartsWith("(")) Then
                wordToReturn = word.Insert(1, delimiter)
            Else
                wordToReturn = delimiter & word
            End If
            Return wordToReturn
        End Function

        ''' <summary>
        ''' Takes the search ByRef and rewrites its SearchText and SearchPreferences.SearchTitle in
        ''' place. When Phonetic is on, it adds the delimiter to each eligible word. When Phonetic
        ''' is off, it turns Phonetic on if the user already typed the delimiter. It returns the
        ''' rewritten text and the rewritten title, joined by a space. SearchPreferences must not be
        ''' Nothing, because it is written to and returned without a check.
        ''' </summary>
        Private Function ParseWords(ByRef search As Model.Search, Optional ByVal delimiter As String = "?") As String
            Dim wordsTitle As String() = Nothing
            Dim hasDoubleCotesTitle As Boolean
            'If there are filter on title, process the expression.
            If search.SearchPreferences IsNot Nothing AndAlso Not String.IsNullOrEmpty(search.SearchPreferences.SearchTitle.Trim()) Then
                wordsTitle = search.SearchPreferences.SearchTitle.Trim().Split(" "c)
                hasDoubleCotesTitle = (search.SearchPreferences.SearchTitle.StartsWith("""") And search.SearchPreferences.SearchTitle.EndsWith(""""))
            End If

            Dim words = search.SearchText.Trim().Split(" "c)
            Dim hasDoubleCotes = (search.SearchText.StartsWith("""") And search.SearchText.EndsWith(""""))

            ' Text and title are cleared, then rebuilt from the split pieces, so the original
            ' strings are replaced even where no word changes.
            If (search.Phonetic) Then
                search.SearchText = ""
                search.SearchPreferences.SearchTitle = ""

                For i As Integer = 0 To words.GetUpperBound(0)
                    Dim word As String = words(i)
                    If (word.Length > 0) Then

                        ' For a quoted phrase, the opening quote is taken off the first word and
                        ' the closing quote off the last word before marking, then put back. For
                        ' example, "big house" in quotes becomes "?big ?house" in quotes. A single
                        ' quoted word goes through both steps: "house" in quotes becomes "?house"
                        ' in quotes.
                        If (hasDoubleCotes And i = 0) Then
                            word = word.Substring(1)
                        End If

                        If (hasDoubleCotes And i = words.GetUpperBound(0)) Then
                            word = word.Substring(0, word.Length - 1)
                        End If

                        ' A word is left unmarked when it already starts with the delimiter,
                        ' contains "*", or is rejected by AddQuestionMarkNeeded. For example,
                        ' "?car", "car*", "-car" and "42" stay as they are, while "car" becomes
                        ' "?car".
                        If Not word.StartsWith(delimiter) And Not word.Contains("*") And AddQuestionMarkNeeded(word) Then
                            word = AddDelimiterMark(word, delimiter)
                        End If

                        If hasDoubleCotes And i = 0 Then
                            word = """" & word
                        End If

                        If (hasDoubleCotes And i = words.GetUpperBound(0)) Then
                            word = word & """"
                        End If
                    End If
                    ' Empty pieces, which come from repeated spaces, are stored back unchanged, so
                    ' rejoining with single spaces keeps the original spacing.
                    words(i) = word
                Next

                search.SearchText = String.Join(" ", words)

                If (wordsTitle IsNot Nothing) Then
                    For i As Integer = 0 To wordsTitle.GetUpperBound(0)
                        Dim wordTitle As String = wordsTitle(i)
                        If wordTitle.Length > 0 Then

                            If (hasDoubleCotesTitle And i = 0) Then
                                wordTitle = wordTitle.Substring(1)
                            End If

                            If (hasDoubleCotesTitle And i = wordsTitle.GetUpperBound(0)) Then
                                wordTitle = wordTitle.Substring(0, wordTitle.Length - 1)
                            End If

                            If Not wordTitle.StartsWith(delimiter) And Not wordTitle.Contains("*") And AddQuestionMarkNeeded(wordTitle) Then
                                wordTitle = AddDelimiterMark(wordTitle, delimiter)
                            End If

                            If hasDoubleCotesTitle And i = 0 Then
                                wordTitle = """" & wordTitle
                            End If

                            If (hasDoubleCotesTitle And i = wordsTitle.GetUpperBound(0)) Then
                                wordTitle = wordTitle & """"
                            End If
                        End If

                        wordsTitle(i) = wordTitle

                    Next
                    If wordsTitle.Length > 0 Then
                        search.SearchPreferences.SearchTitle = String.Join(" ", wordsTitle)
                        ' The rebuilt title is wrapped as a field clause. For example, "?roof"
                        ' becomes "fielddata_title:(?roof)".
                        search.SearchPreferences.SearchTitle = "fielddata_title:(" + search.SearchPreferences.SearchTitle + ")"
                    End If

                End If

            Else
                search.SearchText = String.Join(" ", words)
                For Each word In words
                    ' A word the user typed with the delimiter, such as "?car", switches the
                    ' search to phonetic without changing the text. The text loop has no early
                    ' exit, but the result is the same as the title loop's.
                    If word.Length > 0 AndAlso word.StartsWith(delimiter) Then
                        search.Phonetic = True
                    End If
                Next
                If (wordsTitle IsNot Nothing) Then
                    search.SearchPreferences.SearchTitle = String.Join(" ", wordsTitle)
                    For Each wordTitle In wordsTitle
                        If wordTitle.Length > 0 AndAlso wordTitle.StartsWith(delimiter) Then
                            search.Phonetic = True
                            Exit For
                        End If
                    Next

                    If wordsTitle.Length > 0 Then
                        search.SearchPreferences.SearchTitle = "fielddata_title:(" + search.SearchPreferences.SearchTitle + ")"
                    End If
                End If
            End If

            ' If the title was blank it is unchanged, so the result may end with a space followed
            ' by that blank title.
            Return search.SearchText & " " & search.SearchPreferences.SearchTitle
        End Function

        ''' <summary>
        ''' Finds the values between startPart and endPart in the input string and adds them to the words list
        ''' </summary>
        Public Shared Sub FillWordsList(inputString As String, startPart As String, endPart As String, ByRef words As ArrayList)
            ' The list is ByRef, so a caller can pass an unassigned variable and get a new list
            ' back. A list passed in already gets the new values appended.
            If words Is Nothing Then
                words = New ArrayList()
            End If

            Dim sign = String.Empty

            ' Only ")" is escaped, because it is a regex metacharacter. startPart and any other
            ' endPart are inserted as raw regex text.
            If endPart = ")" Then
                sign = "\"
            End If

            ' The captured run is made of word, hyphen, dot and whitespace characters. For
            ' example, ":=abc)" matched with ":=" and ")" yields "abc". The ":" pattern does not
            ' match ":=abc)", because "=" is outside the class.
            Dim wordRegex As New Regex(startPart & "([\w-\.\s]+)" & sign & endPart)
            Dim matches As MatchCollection = wordRegex.Matches(inputString)
            If matches IsNot Nothing Then
                For Each item As Match In matches
                    ' The delimiters are removed by length. For example, ":&gt;5)" loses 5
                    ' characters at the front and 1 at the end, which leaves "5".
                    Dim str = item.Value.Remove(0, startPart.Length)
                    str = str.Remove(str.Length - endPart.Length, endPart.Length)

                    words.Add(str)


                Next
            End If
        End Sub

#Region "Search query"

        Public Shared Sub FixSearchText(ByRef textToSeacrh As String)
            If Not String.IsNullOrEmpty(textToSeacrh) Then
                ' Only a hyphen with spaces on both sides is dropped. For example, "red - blue"
                ' becomes "red blue", while "e-mail" is untouched.
                textToSeacrh = textToSeacrh.Replace(" - ", " ")
                ' Spaces are collapsed before IncrementNumberNear runs, because its pattern allows
                ' exactly one whitespace character between "#near", the number and the bracketed
                ' words.
                textToSeacrh = ReplaceSpaces(textToSeacrh)
                textToSeacrh = IncrementNumberNear(textToSeacrh)
                ' The separators are handled one at a time on the already-rewritten text. The "."
                ' call returns its input unchanged.
                textToSeacrh = ReplaceHyphen(textToSeacrh, ":")
                textToSeacrh = ReplaceHyphen(textToSeacrh, "/")
                textToSeacrh = ReplaceHyphen(textToSeacrh, "\")
                textToSeacrh = ReplaceHyphen(textToSeacrh, ".")
                textToSeacrh = Gartania.StringHelperFunctions.String.FixSearchForString(textToSeacrh, False)

            End If
        End Sub

        ''' <summary>
        ''' Unlike FixSearchText, this does not collapse spaces and has no empty-string check. A
        ''' Nothing value throws on the first Replace, and a "#near" written with double spaces is
        ''' not rewritten.
        ''' </summary>
        Public Shared Sub FixSearchTitle(ByRef titleToSearch As String)
            titleToSearch = titleToSearch.Replace(" - ", " ")
            titleToSearch = IncrementNumberNear(titleToSearch)

            titleToSearch = ReplaceHyphen(titleToSearch, ":")
            titleToSearch = ReplaceHyphen(titleToSearch, "/")
            titleToSearch = ReplaceHyphen(titleToSearch, "\")
            titleToSearch = ReplaceHyphen(titleToSearch, ".")
        End Sub

        ''' <summary>
        ''' "~~" gives a range of values, and both ends are equal here, so each clause is an exact
        ''' value. With drafts, documents with a published value of 0 or 1 match. Without drafts,
        ''' only 1 matches.
        ''' </summary>
        Public Shared Function GetVersionQuery(ByVal searchDrafts As Boolean) As String
            If searchDrafts Then
                Return "((fielddata_publishedversion contains (0~~0)) OR (fielddata_publishedversion contains (1~~1)))"
            Else
                Return "(fielddata_publishedversion contains (1~~1))"
            End If
        End Function

        ''' <summary>
        ''' An OU with id 0 gives an empty clause, so the search is not limited by location. A node
        ''' type other than the four listed also gives an empty clause. For example, node 42 of type
        ''' OU_FOLDER gives "(fielddata_oufolders contains (42~~42))".
        ''' </summary>
        Public Shared Function GetLocationQuery(ByVal nodeId As Integer, ByVal nodeType As NodeType) As String
            Dim locationQuery As String = ""
            If (nodeType = NodeType.OU) AndAlso (nodeId = 0) Then
                locationQuery = ""
            Else
                If nodeType = NodeType.OU Then
                    locationQuery = String.Format("(fielddata_ous contains ({0}~~{1}))", nodeId.ToString, nodeId.ToString)
                End If
                If nodeType = NodeType.OU_FOLDER Then
                    locationQuery = String.Format("(fielddata_oufolders contains ({0}~~{1}))", nodeId.ToString, nodeId.ToString)
                End If
                If nodeType = NodeType.FILE Then
                    locationQuery = String.Format("(fielddata_files contains ({0}~~{1}))", nodeId.ToString, nodeId.ToString)
                End If
                If nodeType = NodeType.FILE_FOLDER Then
                    locationQuery = String.Format("(fielddata_filefolders contains ({0}~~{1}))", nodeId.ToString, nodeId.ToString)
                End If
            End If

            Return locationQuery
        End Function
        ''' <summary>
        ''' It will parse the SearchText and create a query from it.
        ''' </summary>
        Public Shared Function GetSearchQuery(provider As Model.Provider, search As Model.Search) As String

            ' Text and title go through SearchFilterTextHelper first; the description does not.
            ' The search's own strings are not changed, because only local copies are fixed below.
            Dim queryText As String = SearchFilterTextHelper.GetFilterTextWithPossibleCpr(search.SearchText)
            Dim searchTitle As String = SearchFilterTextHelper.GetFilterTextWithPossibleCpr(search.SearchPreferences.SearchTitle)
            Dim searchDescription As String = search.SearchPreferences.SearchDescription


            ' These subs take their argument ByRef, so the local strings are rewritten.
            ' searchDescription must not be Nothing, because FixSearchTitle has no null check.
            FixSearchText(queryText)
            FixSearchTitle(searchTitle)
            FixSearchTitle(searchDescription)

            ' Keeps only the noise lists for the kinds being searched. File-folder lists are also
            ' kept when only OU folders are searched, and lists for any other table id are
            ' dropped. The chosen lists reach the filter only when the search has one.
            Dim noiseList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.dtSearch.DtSearchNoiseList) = GartaNia.Fundamentals.Model.dtSearch.DtSearchNoiseList.LoadAll(provider)

            If noiseList IsNot Nothing Then
                Dim needNoiseList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.dtSearch.DtSearchNoiseList)
                For Each noiseObject In noiseList
                    Select Case noiseObject.TableId
                        Case TableId.DOCUMENT
                            If search.SearchDocuments Then
                                needNoiseList.Add(noiseObject)
                            End If
                            Exit Select
                        Case TableId.FILE
                            If search.SearchFiles Then
                                needNoiseList.Add(noiseObject)
                            End If
                            Exit Select
                        Case TableId.FILE_FOLDER
                            If search.SearchFileFolders Then
                                needNoiseList.Add(noiseObject)
                            Else
                                If search.SearchOuFolders Then
                                    needNoiseList.Add(noiseObject)
                                End If

                            End If
                            Exit Select
                    End Select
                Next


                If search.SearchFilter IsNot Nothing Then
                    search.SearchFilter.SetNoiseLists(needNoiseList)
                End If

            End If


            ' The main text is processed with an empty field name, so it searches all fields. The
            ' title and description are processed below with their own field names.
            queryText = Model.Search.ProcessExpression(queryText, "", Model.SearchFilter.SearchFilter.NoiseWords)

            Dim filterString As String = String.Empty
            If search.SearchFilter IsNot Nothing Then
                ' The flag is set through the type name rather than on this search's filter, so
                ' the value is shared. It must be set before ToString, which renders the filter
                ' text.
                Model.SearchFilter.SearchFilter.SearchPhonetic = search.Phonetic
                filterString = search.SearchFilter.ToString()
            End If

            ' words starts as Nothing, and the first FillWordsList call creates the list. The
            ' eight calls collect the values that follow ":=", ":", ":&gt;" and ":&lt;", each
            ' ending with either ")" or a space.
            Dim words As ArrayList
            FillWordsList(filterString, ":=", ")", words)
            FillWordsList(filterString, ":", ")", words)

            FillWordsList(filterString, ":=", " ", words)
            FillWordsList(filterString, ":", " ", words)

            FillWordsList(filterString, ":&gt;", ")", words)
            FillWordsList(filterString, ":&lt;", ")", words)

            FillWordsList(filterString, ":&gt;", " ", words)
            FillWordsList(filterString, ":&lt;", " ", words)
            ' connectWord becomes "AND " only when both a text part and a filter exist. For
            ' example, text "house" and filter "(x)" give "house AND (x)". With no text, the
            ' filter stands alone.
            Dim connectWord = String.Empty
            If queryText.Length > 0 AndAlso filterString.Length > 0 Then
                connectWord = "AND "
            End If
            ' A title is appended to the text with AND. With no text, the title becomes the text,
            ' and a filter is then joined to it with "AND ".
            If searchTitle.Length > 0 Then
                searchTitle = "(" & Model.Search.ProcessExpression(searchTitle, "fielddata_title", Model.SearchFilter.SearchFilter.NoiseWords).Trim & ")"
                If queryText.Length > 0 Then
                    queryText = queryText & " " & "AND " & searchTitle
                Else
                    queryText = searchTitle
                    If filterString.Length > 0 Then
                        connectWord = "AND "
                    End If
                End If
            End If

            ' Works like the title. For example, text "house" and a title give "house AND (title
            ' part) AND (description part)".
            If searchDescription.Length > 0 Then
                searchDescription = "(" & Model.Search.ProcessExpression(searchDescription, "fielddata_description", Model.SearchFilter.SearchFilter.NoiseWords).Trim & ")"
                If queryText.Length > 0 Then
                    queryText = queryText & " " & "AND " & searchDescription
                Else
                    queryText = searchDescription
                    If filterString.Length > 0 Then
                        connectWord = "AND "
                    End If
                End If
            End If

            ' Rules are applied to the combined text and to the filter separately, after both are
            ' complete, so title and description parts are covered too.
            Dim replacementRuleList = GartaNia.Fundamentals.Model.DtSearch.ReplacementRule.LoadAll(provider)
            If replacementRuleList IsNot Nothing Then
                queryText = Global.GartaNia.Fundamentals.Model.DtSearch.ReplacementRule.GetStringValueWithReplacementOptions(queryText, replacementRuleList)
                filterString = Global.GartaNia.Fundamentals.Model.DtSearch.ReplacementRule.GetStringValueWithReplacementOptions(filterString, replacementRuleList)
            End If

            ' The final Trim removes the trailing space left when connectWord and the filter are
            ' empty. For example, with everything empty, " " becomes "".
            Dim query As String = queryText & " " & connectWord & filterString

            Return query.Trim()

        End Function

        ''' <summary>
        ''' Formats each output string of the permutation with queryPattern and joins the results
        ''' with " OR ". For example, outputs a, b and c with the pattern "({0})" give "(a) OR (b)
        ''' OR (c)".
        ''' </summary>
        Public Shared Function GetSubQueryWithPermutation(ByVal queryString As String, queryPattern As String) As String

            Dim strPerm As New SearchHelperClasses.StringPermutation(queryString)
            strPerm.CalcPermutation(0)
            Dim listLines As List(Of String) = strPerm.OutputStrings
            Dim retText As String = ""

            For i As Integer = 0 To listLines.Count - 1
                ' At most ten permutations are used. On the eleventh, the trailing " OR " is
                ' trimmed and the loop stops.
                If i >= 10 Then
                    retText = retText.Trim(" OR ".ToCharArray)
                    Exit For
                End If
                retText = retText & String.Format(queryPattern, listLines(i))
                If i < listLines.Count - 1 Then
                    retText = retText & " OR "
                End If
            Next
            Return retText

        End Function


        ''' <summary>
        ''' Turns a loose query into explicit boolean syntax. For example, red +car -blue "big
        ''' house" gives: red AND car AND NOT blue AND "big house". The whole query is lowercased
        ''' first. queryModified is set to False only when the query is returned as it was. Terms
        ''' are collected by a small state machine: tokens holds each term's operator and kinds
        ''' holds the term text.
        ''' </summary>
        Public Shared Function GetSearchQueryFromGoogleStyle(query As String, fieldName As String, noiseWords As List(Of String), ByRef queryModified As Boolean) As String
            Dim tokens As ArrayList = New ArrayList()
            Dim kinds As ArrayList = New ArrayList()

            query = query.ToLower()

            Dim retText As String = ""
            ' A query that already uses " and ", " or " or " w/" is returned as-is, apart from
            ' lowercasing, and with queryModified False.
            If query.Contains(" and ") Or query.Contains(" or ") Or query.ToLower.Contains(" w/") Then
                queryModified = False
                Return query
            End If

            ' The state is one of "start", "token", "quote" or "operator". lastChar is the
            ' character before currentChar, and is used to tell an operator inside a word from one
            ' that starts a term.
            Dim state As String = "start"
            Dim lastChar As String
            Dim currentChar As String
            Dim operator1 As String
            Dim token As String

            Dim tmpi As Integer = -1
            While True
                tmpi += 1
                If tmpi > query.Length - 1 Then
                    Exit While
                End If
                If tmpi = 0 Then
                    lastChar = query.Substring(0, 1)
                Else
                    lastChar = currentChar
                End If
                currentChar = query.Substring(tmpi, 1)
                If state = "start" Then
                    ' In the start state, "-" or "+" begins an operator and a double quote begins
                    ' a phrase. A character that has a code of '0' or higher, or is *, &, . or a
                    ' comma, begins a word. Anything else, such as a space, is skipped.
                    If currentChar.Equals("-") Or currentChar.Equals("+") Then
                        'AND, NOT
                        operator1 = currentChar
                        token = ""
                        state = "operator"
                    Else
                        If currentChar.Equals("""") Then
                            'PHRASE
                            operator1 = ""
                            token = """"
                            state = "quote"
                        ElseIf (System.Convert.ToInt32(currentChar(0)) < System.Convert.ToInt32("0"c) AndAlso Not currentChar.Equals("*") AndAlso Not currentChar.Equals("&") AndAlso Not currentChar.Equals(".")) AndAlso Not currentChar.Equals(",") Then
                            ' start state: ignore any characters we don't know what to do with.
                            Continue While
                        Else
                            ' WORD TOKEN
                            operator1 = ""
                            token = currentChar
                            state = "token"
                        End If
                    End If
                ElseIf state = "token" Then
                    ' Word characters are anything from '0' upward, which covers letters, digits
                    ' and several symbols, plus *, & , . and the comma. "-" or "+" directly after
                    ' a non-space stays in the word, so "e-mail" is one term. Any other character
                    ' ends the term and is itself consumed.
                    If (System.Convert.ToInt32(currentChar(0)) >= System.Convert.ToInt32("0"c)) OrElse currentChar.Equals("*") OrElse currentChar.Equals("&") OrElse currentChar.Equals(".") OrElse currentChar.Equals(",") Then
                        ' letters and numbers change us from start state.
                        token += currentChar
                    ElseIf (currentChar.Equals("-") Or currentChar.Equals("+")) AndAlso Not lastChar.Equals(" ") Then
                        token += currentChar
                    Else
                        ' non-letters and non-numbers bump us back to start state.
                        tokens.Add(operator1)
                        kinds.Add(token)
                        state = "start"
                    End If
                ElseIf state = "quote" Then
                    ' Everything up to the next double quote is literal, and the stored term keeps
                    ' both quotes. A phrase whose closing quote never comes is not stored, because
                    ' only an unfinished word is saved after the loop.
                    If currentChar.Equals("""") Then
                        ' quotes bump us back to start state.
                        tokens.Add(operator1)
                        kinds.Add(token & """")
                        state = "start"
                    Else
                        ' other characters are literals.
                        token += currentChar
                    End If
                ElseIf state = "operator" Then
                    ' operator state only evaluates the next character.
                    If currentChar.Equals("""") Then
                        'quote
                        token = """"
                        state = "quote"
                    ElseIf (System.Convert.ToInt32(currentChar(0)) >= System.Convert.ToInt32("0"c)) OrElse currentChar.Equals("*") OrElse currentChar.Equals("&") OrElse currentChar.Equals(".") OrElse currentChar.Equals(",") Then
                        token = currentChar
                        state = "token"
                    Else
                        state = "start"
                    End If
                Else
                    retText = query
                End If
            End While
            'handle strings ending while inside a word token
            If state.Equals("token") Then
                ' Saves a word still being built when the input ends. An unfinished phrase is not
                ' saved.
                tokens.Add(operator1)
                kinds.Add(token)
            End If
            ' The first term never gets a connector. Its operator is ignored and it is not checked
            ' against the noise words, so "-blue red" gives "blue AND red".
            If String.IsNullOrEmpty(retText) Then
                Dim currentWordIsNoise As Boolean = False
                For i As Integer = 0 To tokens.Count - 1
                    Dim andString As String
                    If i = 0 Then
                        andString = ""
                    Else
                        ' Later terms found in noiseWords are skipped entirely, along with their
                        ' operators.
                        If noiseWords IsNot Nothing AndAlso noiseWords.Contains(kinds(i).ToString.ToLower()) Then
                            currentWordIsNoise = True
                            Continue For
                        Else

                            currentWordIsNoise = False
                            If Not currentWordIsNoise AndAlso Not String.IsNullOrEmpty(retText) Then
                                ' "+" and a missing operator both give " AND ", and "-" gives "
                                ' AND NOT ".
                                If tokens(i).Equals("+") Or String.IsNullOrEmpty(tokens(i).ToString()) Then
                                    andString = " AND "
                                ElseIf tokens(i).Equals("-") Then
                                    andString = " AND NOT "
                                End If
                            End If
                        End If
                    End If

                    ' With a field name, each term is wrapped as a field clause. For example,
                    ' "car" with fielddata_title gives "(fielddata_title contains (car))".
                    If String.IsNullOrEmpty(fieldName) Then
                        retText = retText & andString & kinds(i).ToString()
                    Else
                        retText = retText & andString & "(" & fieldName & " contains (" & kinds(i).ToString() & "))"
                    End If
                Next


            End If

            queryModified = True
            Return retText
        End Function

        ''' <summary>
        ''' Returns an empty string unless synonyms are requested. When they are, this changes the
        ''' search in place, replacing its words with synonym groups and setting Phonetic to False,
        ''' and then builds the query with the normal GetSearchQuery. The caller sees those changes
        ''' afterwards.
        ''' </summary>
        Public Shared Function GetSearchSynonymQuery(provider As Model.Provider, search As Model.Search) As String
            Dim queryResult As String = String.Empty
            If (search.SearchSynonyms) Then
                FixSearchForSynonymSearch(provider, search)
                queryResult = GetSearchQuery(provider, search)
            End If

            Return queryResult
        End Function
#End Region

#Region "Replace hyphen"

        ''' <summary>
        ''' Repeats the replace until no double space is left. For example, four spaces become two
        ''' on the first pass and one on the second. Only space characters are collapsed. A Nothing
        ''' input throws, and FixSearchText calls this only after its own empty check.
        ''' </summary>
        Public Shared Function ReplaceSpaces(ByVal inputString As String) As String
            While (inputString.Contains("  "))
                inputString = inputString.Replace("  ", " ")
            End While

            Return inputString
        End Function

        ''' <summary>
        ''' The True argument makes any call to this method a compile error, so the body below
        ''' cannot be reached from compiled code. It would join words with AND, so "red car" would
        ''' become "red AND car".
        ''' </summary>
        <System.Obsolete("This method is obsolete. Use GetSearchQueryFromGoogleStyle instead", True)>
        Public Shared Function ReplaceOrs(ByVal inputString As String) As String
            If Not (String.IsNullOrEmpty(inputString) OrElse inputString.ToLower.Contains(" and ") OrElse inputString.ToLower.Contains(" or ") OrElse inputString.ToLower.Contains(" w/") OrElse inputString.Contains("""")) Then
                Dim spaceRegex As New Regex("\s+")
                inputString = Regex.Replace(inputString, "\s+", " AND ")
            End If

            Return inputString
        End Function

        ''' <summary>
        ''' A "." separator returns the input at once, as does an empty input or one that contains "
        ''' w/". Otherwise the separator is turned into a space, or into a quoted two-word phrase,
        ''' depending on whether the text already has quotes.
        ''' </summary>
        Public Shared Function ReplaceHyphen(ByVal inputString As String, ByVal hyphen As String) As String
            If hyphen = "." Then Return inputString

            If (String.IsNullOrEmpty(inputString) OrElse inputString.ToLower.Contains(" w/")) Then
                Return inputString
            End If

            ' When the text already contains a quote, every separator simply becomes a space. For
            ' example, "a:b" in quotes becomes "a b" in quotes.
            If inputString.Contains(hyphen) AndAlso inputString.Contains("""") Then
                '#807: Part search terms should be seperated (replacing with space and setting word as phrase on client side, it is handles on te server side)
                inputString = inputString.Replace(hyphen, " ")
            ElseIf inputString.Contains(hyphen) AndAlso Not inputString.Contains("""") Then
                ' Without quotes, the separator and the runs of word, "-", "@" and "/" characters
                ' around it become a quoted phrase. For example, report a:b becomes report "a b".
                ' The separator is escaped with a backslash so that "." or "\" are taken
                ' literally.
                inputString = Regex.Replace(inputString, "([\w\-\@/]*)\" + hyphen + "([\w\-\@/]*)", """$1 $2""")
            End If

            Return inputString
        End Function

#End Region

#Region "Increment number"

        ''' <summary>
        ''' Finds each "#near N (w1 w2)" clause, where the "#" is written as \x23 in the pattern and
        ''' the letters may be in any case. Each clause is rewritten as "w1 w/N w2", so "#NEAR 5
        ''' (red car)" becomes "red w/5 car". Any exception ends the rewriting and returns the
        ''' string as far as it has been rewritten.
        ''' </summary>
        Public Shared Function IncrementNumberNear(ByVal inputString As String) As String
            If (String.IsNullOrEmpty(inputString)) Then
                Return inputString
            End If

            Try
                Dim listMatches As New ArrayList()
                ' Exactly one whitespace character must separate the parts, and the bracket must
                ' hold exactly two alphanumeric words. That is why FixSearchText collapses spaces
                ' first.
                Dim regExpressionNear As New Regex(String.Format("\x23(N|n)(E|e)(A|a)(R|r)\s{0}\s\([a-zA-Z0-9]+\s[a-zA-Z0-9]+\)", "\d+"))

                Dim colOfMatches As MatchCollection = regExpressionNear.Matches(inputString)

                Dim eval As New MatchEvaluator(AddressOf IncrementMatch)
                If (colOfMatches IsNot Nothing AndAlso colOfMatches.Count > 0) Then
                    For Each m As Match In colOfMatches
                        Dim nearInteger As Integer = -1

                        nearInteger = GetNearNumberFromMatch(m.Value)


                        ' Each distinct distance is kept once, and -1, meaning no number could be
                        ' read, is left out.
                        If nearInteger <> -1 AndAlso Not listMatches.Contains(nearInteger) Then
                            listMatches.Add(nearInteger)
                        End If
                    Next
                    If (listMatches IsNot Nothing AndAlso listMatches.Count > 0) Then
                        listMatches.Sort()

                        ' Distances are sorted, then processed from largest to smallest. Each pass
                        ' builds a pattern with that exact number, so every clause is rewritten by
                        ' the pass for its own distance.
                        For i As Integer = listMatches.Count - 1 To 0 Step -1
                            Dim nearInteger As Integer = CInt(listMatches(i))
                            Dim reg As New Regex(String.Format("\x23(N|n)(E|e)(A|a)(R|r)\s{0}\s\([a-zA-Z0-9]+\s[a-zA-Z0-9]+\)", nearInteger))
                            inputString = reg.Replace(inputString, eval)
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try


            Return inputString
        End Function

        ''' <summary>
        ''' Rebuilds one matched clause. It takes the bracketed pair, strips the brackets and splits
        ''' on whitespace. It returns an empty string, which removes the clause, when the bracket is
        ''' missing or does not hold exactly two parts.
        ''' </summary>
        Public Shared Function IncrementMatch(m As Match) As String
            Dim nearInteger As Integer = -1
            Dim reg As New Regex("\([a-zA-Z0-9]+\s[a-zA-Z0-9]+\)")
            Dim withoutNumberWords As Match = Regex.Match(m.Value, "\([a-zA-Z0-9]+\s[a-zA-Z0-9]+\)")
            If (withoutNumberWords.Success) Then
                Dim withoutNumberArray As String() = withoutNumberWords.Value.TrimStart("(".ToCharArray()).TrimEnd(")".ToCharArray()).Replace("  ", " ").Split()
                If withoutNumberArray.Length = 2 Then

                    nearInteger = GetNearNumberFromMatch(m.Value)
                    If nearInteger <> -1 Then
                        ' For example, the match "#near 3 (red car)" gives red, car and distance
                        ' 3, which produce "red w/3 car".
                        Return String.Format(withoutNumberArray(0) & " w/{0} " & withoutNumberArray(1), nearInteger)
                    Else
                        Throw New Exception("Not finded integer!")
                    End If
                End If
                Return String.Empty
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Returns the first run of digits as an Integer, which is the distance, because it comes
        ''' before the bracketed words. It returns -1 when there are no digits or the digits
        ''' overflow CInt. For example, "#near 99999999999 (a b)" gives -1.
        ''' </summary>
        Public Shared Function GetNearNumberFromMatch(mathValue As String) As Integer
            Try
                Dim regExpressionNumber As New Regex("\d+")
                Dim colNumbers As MatchCollection = regExpressionNumber.Matches(mathValue)

                If (colNumbers IsNot Nothing AndAlso colNumbers.Count > 0) Then
                    Return CInt(colNumbers(0).Value)
                End If
            Catch ex As Exception

                Return -1
            End Try
            Return -1
        End Function

#End Region

#End Region

#Region "Synonyms"

        ''' <summary>
        ''' Works in two passes. First, every distinct search word is replaced in the text, title
        ''' and description by a unique key. Then each key is replaced by its synonym group, such as
        ''' "(auto OR vehicle)", or by the original word when it has none. Because every word is
        ''' masked before any synonyms are put in, words inside an inserted synonym group are not
        ''' rewritten again.
        ''' </summary>
        Public Shared Sub FixSearchForSynonymSearch(provider As Model.Provider, ByRef search As Model.Search)

            ' Synonym searches are never phonetic. This change stays on the caller's search after
            ' the method returns.
            search.Phonetic = False

            Dim searchWords As List(Of String) = GetSearchWords(search)
            If ((searchWords Is Nothing) OrElse (searchWords.Count = 0)) Then
                Return
            End If

            Dim stringWordDictionary = New GartaNiaDictionary(Of String, String)
            For Each word As String In searchWords
                If String.IsNullOrEmpty(word) Then
                    Continue For
                End If
                ' GetSearchWords returns each word once, and distinct words give distinct keys, so
                ' Add never meets a duplicate key.
                Dim key As String = GetKey(word)
                stringWordDictionary.Add(key, word)
                search.SearchText = search.SearchText.Replace(word, key)

                'Search filter of title and description which not containing #near
                search.SearchPreferences.SearchTitle = search.SearchPreferences.SearchTitle.Replace(word, key)
                search.SearchPreferences.SearchDescription = search.SearchPreferences.SearchDescription.Replace(word, key)
            Next


            Dim synonymQuery As String
            ' Each key is swapped back in the same three strings in which it was placed.
            For Each key As String In stringWordDictionary.Keys
                Dim value As String = stringWordDictionary(key)
                synonymQuery = GetSynonymString(provider, value)

                If Not String.IsNullOrEmpty(synonymQuery) Then
                    search.SearchText = search.SearchText.Replace(key, synonymQuery)
                    search.SearchPreferences.SearchTitle = search.SearchPreferences.SearchTitle.Replace(key, synonymQuery)
                    search.SearchPreferences.SearchDescription = search.SearchPreferences.SearchDescription.Replace(key, synonymQuery)
                Else
                    search.SearchText = search.SearchText.Replace(key, value)
                    search.SearchPreferences.SearchTitle = search.SearchPreferences.SearchTitle.Replace(key, value)
                    search.SearchPreferences.SearchDescription = search.SearchPreferences.SearchDescription.Replace(key, value)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Wraps every character in SEPARATOR. For example, "ab" becomes SEPARATOR, a, SEPARATOR,
        ''' b, SEPARATOR. An empty word would give SEPARATOR alone, but the caller skips empty
        ''' words.
        ''' </summary>
        Private Shared Function GetKey(word As String) As String
            Dim retvalue = String.Empty
            For Each letter As Char In word.ToCharArray()
                retvalue += SEPARATOR & letter
            Next
            retvalue += SEPARATOR
            Return retvalue
        End Function

        ''' <summary>
        ''' Collects candidate words from the preference text, title and description, split on
        ''' single spaces. One leading "(" and one trailing ")" are removed from each piece. For
        ''' example, "(red OR -blue)" yields only red: "OR" is a keyword and "-blue" is an
        ''' exclusion. An empty piece can be kept once, and the caller skips it.
        ''' </summary>
        Private Shared Function GetSearchWords(search As Model.Search) As List(Of String)
            Dim searchWords As List(Of String) = New List(Of String)
            Dim wordsList = New List(Of String)(search.SearchPreferences.SearchText.Trim().Split(" "c))
            wordsList.AddRange(search.SearchPreferences.SearchTitle.Trim().Split(" "c))
            wordsList.AddRange(search.SearchPreferences.SearchDescription.Trim().Split(" "c))

            For Each word As String In wordsList
                If (word.StartsWith("(")) Then
                    word = word.Remove(0, 1)
                End If
                If (word.EndsWith(")")) Then
                    word = word.Remove(word.Length - 1, 1)
                End If

                ' Duplicates, words starting with "-" and the keywords are left out. Since the "("
                ' is removed first, "(-blue" is also left out.
                If (Not searchWords.Contains(word) AndAlso Not word.StartsWith("-") AndAlso Not IsKeyWord(word)) Then
                    searchWords.Add(word)
                End If
            Next

            Return searchWords
        End Function

        ''' <summary>
        ''' The comparison ignores case, and only "and" and "or" count, so a word such as "not" is
        ''' treated as an ordinary search word.
        ''' </summary>
        Private Shared Function IsKeyWord(ByVal word As String) As Boolean
            Return (word.ToLower() = "and" OrElse word.ToLower() = "or")
        End Function

        ''' <summary>
        ''' Removes every "&lt;" and every apostrophe from a synonym before it goes into the query.
        ''' </summary>
        Private Shared Function ReplaceWrongChar(ByVal word As String) As String
            Return word.Replace("<", "").Replace("'", "")
        End Function

        ''' <summary>
        ''' Joins the cleaned synonyms of the word with " OR " inside brackets, leaving out any that
        ''' become empty. When no synonyms are found, it returns an empty string, and
        ''' FixSearchForSynonymSearch then puts the original word back.
        ''' </summary>
        Private Shared Function GetSynonymString(provider As Model.Provider, ByVal word As String) As String
            Dim returnValue As String = String.Empty
            Dim synonymList = Global.GartaNia.Fundamentals.Model.Synonym.LoadByWord(provider, word)
            If (synonymList IsNot Nothing AndAlso synonymList.Count > 0) Then
                Dim delimiter As String = " OR "

                returnValue = String.Join(delimiter, synonymList.Select(Function(s) ReplaceWrongChar(s.Word)).Where(Function(s) Not String.IsNullOrEmpty(s)).ToArray())
                returnValue = "(" & returnValue & ")"
            End If
            Return returnValue
        End Function

#End Region

#Region "Permission"

        ''' <summary>
        ''' Calls "dtSearch_UsePermissionQuery" on a connection of its own and turns the procedure's
        ''' return value into a Boolean, so any non-zero value means True. Each call costs a
        ''' separate round trip.
        ''' </summary>
        Public Shared Function UsePermissionQuery(provider As Provider) As Boolean
            Dim connection As New SqlConnection(provider.ConnectionString)
            Dim command As New SqlCommand("dtSearch_UsePermissionQuery", connection)
            Try

                command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure

                connection.Open()

                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
            ' The return value is read after the connection is closed. It is already set once
            ' ExecuteNonQuery has completed.
            Return CBool(command.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' When the first admin setting equals "1", the xfilter form is returned instead. Otherwise
        ''' the result is a user clause, optionally ORed with the group clause. For example, user 7
        ''' in groups 3, 4, 5 and 9 gives ((perm_userid contains (7~~7)) OR (perm_groupid contains
        ''' (3~~5 OR 9~~9))).
        ''' </summary>
        Public Shared Function GetPermissionQuery(provider As Provider) As String
            If (DirectCast(Settings.AllSettings(SettingEnum.GartaNia_Sikkerhed_medlemskabAfSuperBrugerGruppeAktiveraSuperbruger).Value, StringValue)(TypeSetting.AdminSetting) = "1") Then
                Return GetPermissionQueryXFilter(provider)
            End If
            Dim StringFormat As String = "(perm_userid contains ({0}~~{1}))"
            Dim userGroups = provider.User.GetUserSubGroups(provider.UserId)

            Dim SuperUserOn As String = DirectCast(Settings.AllSettings(SettingEnum.GartaNia_Sikkerhed_aktiverSuperbruger).Value, StringValue)(TypeSetting.AdminSetting)
            Dim offValue As String = "1"

            Dim sb = New StringBuilder()
            With sb
                .Append(String.Format(StringFormat, provider.UserId.ToString, provider.UserId.ToString))
                ' Groups are added only when the GartaNia_Sikkerhed_aktiverSuperbruger admin
                ' setting is "1" and the user belongs to at least one group.
                If (SuperUserOn = offValue) AndAlso (userGroups.Count > 0) Then
                    .Append(" OR ")
                    .Append(GetPermissionGroupQuery(userGroups))
                End If
            End With


            ' TrimEnd removes any trailing space, "O" or "R" characters from the built text. The
            ' text ends with ")", so it is normally unchanged.
            Return "(" & sb.ToString.TrimEnd(" OR ".ToCharArray) & ")"
        End Function

        ''' <summary>
        ''' Folds the group ids into ranges of consecutive numbers so the query stays short. Every
        ''' id must be a numeric string, since System.Convert.ToInt32 throws otherwise; duplicates are
        ''' removed before folding.
        ''' </summary>
        Private Shared Function GetPermissionGroupQuery(ByVal groupIdList As List(Of String)) As String

            Dim newGroupIdList = groupIdList.Select(Function(s) System.Convert.ToInt32(s)).Distinct().OrderBy(Function(n) n).ToList()
            Dim identSets As New List(Of (Integer, Integer))
            For Each item In newGroupIdList
                ' Ids arrive sorted, so each id either extends the range that ends at id-1 or
                ' starts a new range. For example, 3, 4, 5 and 9 fold into (3,5) and (9,9).
                Dim index = identSets.FindIndex(Function(t) t.Item2 = item - 1)
                If index <> -1 Then
                    identSets(index) = (identSets(index).Item1, item)
                Else
                    identSets.Add((item, item))
                End If
            Next


            ' The ranges are joined with " OR " inside a single perm_groupid clause. An empty id
            ' list gives an empty string.
            Dim StringFormat As String = "(perm_groupid contains ({0}))"
            Dim p As String = "{0}~~{1}"
            Dim groupIdSet = New StringBuilder()

            For Each ts In identSets
                groupIdSet.Append(String.Format(p, ts.Item1, ts.Item2))
                groupIdSet.Append(" OR ")
            Next

            Dim returnValue As String
            If (groupIdSet.Length > 0) Then
                returnValue = String.Format(StringFormat, groupIdSet.ToString.TrimEnd(" OR ".ToCharArray))
            Else
                returnValue = String.Empty
            End If

            Return returnValue

        End Function

        ''' <summary>
        ''' Two tuples are equal only when both their first and second items match.
        ''' </summary>
        Private Shared Function TuplesAreEqual(ByVal t1 As (Integer, Integer), ByVal t2 As (Integer, Integer)) As Boolean
            Return (t1.Item1 = t2.Item1) AndAlso (t1.Item2 = t2.Item2)
        End Function

        ''' <summary>
        ''' Builds the same permission test in xfilter syntax. For example, user 7 gives
        ''' xfilter(word "perm_userid::7~~7"). The group part is added under the same setting and
        ''' group-count rule as in GetPermissionQuery. The whole result is wrapped in brackets.
        ''' </summary>
        Public Shared Function GetPermissionQueryXFilter(provider As Provider) As String
            Dim StringFormat = "word ""perm_userid::{0}~~{0}"""
            Dim p = "xfilter({0})"
            Dim userGroups = provider.User.GetUserSubGroups(provider.UserId)
            Dim superUserOn = DirectCast(Settings.AllSettings(SettingEnum.GartaNia_Sikkerhed_aktiverSuperbruger).Value, StringValue)(TypeSetting.AdminSetting)
            Dim offValue = "1"
            Dim sb = New StringBuilder()

            With sb
                .Append(String.Format(p, String.Format(StringFormat, provider.UserId.ToString)))
                If (superUserOn = offValue) AndAlso (userGroups.Count > 0) Then
                    .Append(" OR ")
                    .Append(GetPermissionGroupQueryXFilter(userGroups))
                End If
            End With
            Return "(" & sb.ToString.TrimEnd(" OR ".ToCharArray) & ")"
        End Function

        Private Shared Function GetPermissionGroupQueryXFilter(ByVal groupIdList As List(Of String)) As String

            ' Unlike GetPermissionGroupQuery, ids are not folded into ranges. Each distinct id
            ' gets its own orword term.
            Dim newGroupIdList = groupIdList.Select(Function(s) System.Convert.ToInt32(s)).Distinct().OrderBy(Function(n) n).ToList()
            Dim groupIdsWithoutSequence = New List(Of Integer)
            Dim formatedXFilter = " orword ""perm_groupid::{0}~~{0}"""
            Dim xFilter = "xfilter({0})"
            Dim bathSize = 40
            Dim iteriation = 0
            Dim xFilters = New StringBuilder()
            Dim xFiltersList = New List(Of String)

            For i As Integer = 0 To newGroupIdList.Count - 1
                Dim groupId = newGroupIdList(i)
                groupIdsWithoutSequence.Add(groupId)

                iteriation += 1
                ' The counter resets at bathSize - 1, so a full batch holds 39 ids. Any ids left
                ' over go into a final batch. For example, 100 ids give batches of 39, 39 and 22.
                If (iteriation = (bathSize - 1)) Then
                    iteriation = 0
                    For Each id In groupIdsWithoutSequence
                        xFilters.Append(String.Format(formatedXFilter, id))
                    Next
                    xFiltersList.Add(String.Format(xFilter, xFilters.ToString))
                    xFilters.Clear()
                    groupIdsWithoutSequence.Clear()
                End If
            Next

            If (groupIdsWithoutSequence.Count > 0) Then
                For Each id In groupIdsWithoutSequence
                    xFilters.Append(String.Format(formatedXFilter, id))
                Next
                xFiltersList.Add(String.Format(xFilter, xFilters.ToString))
            End If

            ' The batches are ORed together inside one pair of brackets. With no groups the result
            ' is an empty string.
            Return If(xFiltersList.Count > 0, String.Format("({0})", String.Join(" OR ", xFiltersList).TrimEnd(" OR ".ToCharArray)), String.Empty)
        End Function
#End Region

        ''' <summary>
        ''' Calls "Dictionary_LoadMatches" with the partial query and table id, and returns the
        ''' first column of every row as a string, in the order the procedure returns them.
        ''' </summary>
        Public Overrides Function GetMatchingWords(currentQuery As String, tableId As TableId) As GartaNiaObjectList(Of String)
            Dim matchingWords As New GartaNiaObjectList(Of String)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Dictionary_LoadMatches", connection)

            command.CommandType = CommandType.StoredProcedure
            ' The parameter size is 50, so a longer value is cut to 50 characters when it is sent.
            command.Parameters.Add("@CurrentQuery", SqlDbType.NVarChar, 50).Value = currentQuery
            command.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId

            command.Connection.Open()
            Try
                Dim dr As SqlDataReader = command.ExecuteReader(CommandBehavior.CloseConnection)

                While dr.Read()
                    matchingWords.Add(dr(0).ToString)
                End While
            Finally
                connection.Close()
            End Try
            Return matchingWords
        End Function

        ''' <summary>
        ''' Wraps the result reader of "dtSearch_Search". The GetOrdinal override stores the ordinal
        ''' of each named column in a field, and each property reads the current row by that ordinal
        ''' through the GartaNiaDB helpers. Every named column must be present, because
        ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name.
        ''' </summary>
        Private Class PerformSearch_Wrapper
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These fields hold column positions, not values. They stay the same for every row of
            ''' the reader.
            ''' </summary>
            Private _tableid As Integer
            Private _recordid As Integer
            Private _score As Integer
            Private _words As Integer
            Private _displayname As Integer
            Private _summary As Integer
            Private _lastedited As Integer
            Private _lasteditedBy As Integer
            Private _SearchData As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            Private _GUID As Integer
            Private _CheckOutPath As Integer
            Private _CheckOutTo As Integer
            Private _DocumentStoreId As Integer
            Private _Deleted As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _DocumentTypeId As Integer
            Private _CustomData As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _dLastEdited As Integer
            Private _dLastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _Type As Integer
            Private _TemplateId As Integer
            Private _Number As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _IsOffline As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _DocumentVersionId As Integer
            Private _RefDocumentId As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Active As Integer
            Private _ActiveDraft As Integer
            Private _Path As Integer
            Private _vGUID As Integer
            Private _Description As Integer
            Private _vDocumentStoreId As Integer
            Private _vCreated As Integer
            Private _vCreatedBy As Integer
            Private _vCreatedBy_Name As Integer
            Private _FileSize As Integer
            Private _EncryptContractId As Integer
            Private _ImageSize As Integer
            Private _ReadOnlyExtension As Integer
            Private _DisplayNamePattern As Integer
            Private _PathToPreview As Integer
            Private _PathToThumbnail As Integer
            Private _PathToPreviewList As Integer
            Private _PathToThumbnailList As Integer
            Private _DocumentStatus As Integer
            Private _OutlookItemKind As Integer
            Private _HasNotes As Integer
            Private _HasTasks As Integer
            Private _OfflineState As Integer
            Private _HasShortcut As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _Length As Integer
            Private _HasAttachment As Integer
            Private _ParentFileIsLocked As Integer
            Private _AgendaItemId As Integer
            Private _CertifiedBySigning As Integer
            Private _Locked As Integer
            Private _AutomaticDiscardingState As Integer
            Private _UseAsSource As Integer

            ''' <summary>
            ''' Each name is looked up once. SqlDataReader.GetOrdinal tries an exact match first,
            ''' then a match that ignores case.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _tableid = GartaNiaDB.SQLDataReader.GetOrdinal("tableid")
                _recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
                _score = GartaNiaDB.SQLDataReader.GetOrdinal("score")
                _words = GartaNiaDB.SQLDataReader.GetOrdinal("words")
                _displayname = GartaNiaDB.SQLDataReader.GetOrdinal("displayname")
                _summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
                _lastedited = GartaNiaDB.SQLDataReader.GetOrdinal("lastedited")
                _lasteditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("lasteditedBy")
                _SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _dLastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("dLastEdited")
                _dLastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("dLastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
                _RefDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("RefDocumentId")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
                _ActiveDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveDraft")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
                _vGUID = GartaNiaDB.SQLDataReader.GetOrdinal("vGUID")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _vDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("vDocumentStoreId")
                _vCreated = GartaNiaDB.SQLDataReader.GetOrdinal("vCreated")
                _vCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy")
                _vCreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy_Name")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _EncryptContractId = GartaNiaDB.SQLDataReader.GetOrdinal("EncryptContractId")
                _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
                _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
                _PathToPreviewList = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreviewList")
                _PathToThumbnailList = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnailList")
                _DocumentStatus = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatus")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _HasTasks = GartaNiaDB.SQLDataReader.GetOrdinal("HasTasks")
                _OfflineState = GartaNiaDB.SQLDataReader.GetOrdinal("OfflineState")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                _Length = GartaNiaDB.SQLDataReader.GetOrdinal("Length")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
                _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
            End Sub

            Public ReadOnly Property tableid As Integer
                Get
                    Return GartaNiaDB.GetInteger(_tableid)
                End Get
            End Property
            Public ReadOnly Property recordid As Integer
                Get
                    Return GartaNiaDB.GetInteger(_recordid)
                End Get
            End Property
            ''' <summary>
            ''' Returned as a Double, and PerformSearch rounds it to an Integer for Relevance.
            ''' </summary>
            Public ReadOnly Property score As Double
                Get
                    Return GartaNiaDB.GetDouble(_score)
                End Get
            End Property
            Public ReadOnly Property words As String
                Get
                    Return GartaNiaDB.GetString(_words)
                End Get
            End Property
            Public ReadOnly Property displayname As String
                Get
                    Return GartaNiaDB.GetString(_displayname)
                End Get
            End Property
            Public ReadOnly Property summary As String
                Get
                    Return GartaNiaDB.GetString(_summary)
                End Get
            End Property
            Public ReadOnly Property lastedited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_lastedited)
                End Get
            End Property
            Public ReadOnly Property lasteditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_lasteditedBy)
                End Get
            End Property
            Public ReadOnly Property SearchData As String
                Get
                    Return GartaNiaDB.GetString(_SearchData)
                End Get
            End Property
            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property
            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            Public ReadOnly Property GUID As String
                Get
                    ' Reads the raw value and calls ToString instead of using a typed helper. A
                    ' DBNull therefore becomes an empty string, and a Guid becomes its standard
                    ' text form. vGUID is read the same way.
                    Return GartaNiaDB.SQLDataReader(_GUID).ToString()
                End Get
            End Property
            Public ReadOnly Property CheckOutPath As String
                Get
                    Return GartaNiaDB.GetString(_CheckOutPath)
                End Get
            End Property
            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property
            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentStoreId)
                End Get
            End Property
            Public ReadOnly Property Deleted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property
            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property
            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property
            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property
            Public ReadOnly Property dLastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_dLastEdited)
                End Get
            End Property
            Public ReadOnly Property dLastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_dLastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property
            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TemplateId)
                End Get
            End Property
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property
            Public ReadOnly Property Published As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property
            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property
            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property
            ''' <summary>
            ''' An Integer rather than a Boolean. FillProperties treats any non-zero value as
            ''' offline.
            ''' </summary>
            Public ReadOnly Property IsOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property
            Public ReadOnly Property Link As String
                Get
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property
            Public ReadOnly Property LinkType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property
            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentVersionId)
                End Get
            End Property
            Public ReadOnly Property RefDocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefDocumentId)
                End Get
            End Property
            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MajorVersion)
                End Get
            End Property
            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinorVersion)
                End Get
            End Property
            Public ReadOnly Property Active As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Active)
                End Get
            End Property
            Public ReadOnly Property ActiveDraft As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ActiveDraft)
                End Get
            End Property
            Public ReadOnly Property Path As String
                Get
                    Return GartaNiaDB.GetString(_Path)
                End Get
            End Property
            Public ReadOnly Property vGUID As String
                Get
                    Return GartaNiaDB.SQLDataReader(_vGUID).ToString()
                End Get
            End Property
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property vDocumentStoreId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_vDocumentStoreId)
                End Get
            End Property
            Public ReadOnly Property vCreated As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_vCreated)
                End Get
            End Property
            Public ReadOnly Property vCreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_vCreatedBy)
                End Get
            End Property
            Public ReadOnly Property vCreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_vCreatedBy_Name)
                End Get
            End Property
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property
            Public ReadOnly Property EncryptContractId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EncryptContractId)
                End Get
            End Property
            Public ReadOnly Property ImageSize As String
                Get
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property
            Public ReadOnly Property ReadOnlyExtension As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property
            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property
            Public ReadOnly Property PathToPreview As String
                Get
                    Return GartaNiaDB.GetString(_PathToPreview)
                End Get
            End Property
            Public ReadOnly Property PathToThumbnail As String
                Get
                    Return GartaNiaDB.GetString(_PathToThumbnail)
                End Get
            End Property
            Public ReadOnly Property PathToPreviewList As String
                Get
                    Return GartaNiaDB.GetString(_PathToPreviewList)
                End Get
            End Property
            Public ReadOnly Property PathToThumbnailList As String
                Get
                    Return GartaNiaDB.GetString(_PathToThumbnailList)
                End Get
            End Property
            Public ReadOnly Property DocumentStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentStatus)
                End Get
            End Property
            Public ReadOnly Property OutlookItemKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property
            Public ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property
            Public ReadOnly Property HasTasks As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasTasks)
                End Get
            End Property
            Public ReadOnly Property OfflineState As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OfflineState)
                End Get
            End Property
            Public ReadOnly Property HasShortcut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property
            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property
            ''' <summary>
            ''' Read as text and passed on unchanged to the version's Length.
            ''' </summary>
            Public ReadOnly Property Length As String
                Get
                    Return GartaNiaDB.GetString(_Length)
                End Get
            End Property
            Public ReadOnly Property HasAttachment As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachment)
                End Get
            End Property
            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property
            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property
            Public ReadOnly Property CertifiedBySigning As Integer
                Get
                    ' Uses a different helper from the other integer columns and passes -1 to it.
                    ' The result is cast to SigningEnums.SigningType for both the document and its
                    ' latest version.
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property
            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
            Public ReadOnly Property AutomaticDiscardingState As DiscardingState
                Get
                    ' The integer is cast to DiscardingState without a range check, so a value
                    ' with no named member still becomes that enum value.
                    Return CType(GartaNiaDB.GetInteger(_AutomaticDiscardingState), DiscardingState)
                End Get
            End Property
            Public ReadOnly Property UseAsSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsSource)
                End Get
            End Property
        End Class


    End Class
End Namespace
