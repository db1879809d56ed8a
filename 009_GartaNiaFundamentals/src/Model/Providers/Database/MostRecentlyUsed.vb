' Loads a user's most recently used, favourite and most frequently used items from SQL Server
' stored procedures and turns each result row into a typed list item for the model layer. Each
' public loader follows the same path: a private _DR helper opens a connection and returns a data
' reader, the reader is wrapped in a typed row class, each row's type id selects which item
' subclass to create, and a FillProperties overload copies the columns into it. Every created item
' receives this provider's Database.Provider, and every loader closes its reader in a Finally
' block, which also closes the connection.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Database.Enums
Imports GartaNia.Fundamentals.GartaNiaModel

Namespace Model.Providers.Database
    Partial Public Class MostRecentlyUsed
        Inherits Model.Providers.MostRecentlyUsed

#Region "Constructor"
        ''' <summary>
        ''' The provider is stored by the base class; taking a Database.Provider here is what lets
        ''' DatabaseProvider cast it back without checking.
        ''' </summary>
        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "Properties"

        ''' <summary>
        ''' Casts the base class's Provider to the database provider, which has the connection
        ''' string and the agenda item loader. The cast holds for instances built through this
        ''' class's constructor.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return CType(Me.Provider, Database.Provider)
            End Get
        End Property

#End Region

#Region "Load Most recently used File Folders"

        ''' <summary>
        ''' Loads up to numberOfFileFolders Outlook file-folder entries for the current user and
        ''' builds one item per row. A row whose type id matches none of the cases raises an
        ''' exception, which ends the whole load and drops items already read.
        ''' </summary>
        Public Overrides Function LoadMostRecentlyUsedFileFoldersOutlook(ByVal numberOfFileFolders As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Result As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Reader As LoadMostRecentlyUsedFileFoldersOutlookMRU
            Dim mru As MostRecentlyUsedBaseItem
            Try
                ' If the _DR helper throws, Reader stays Nothing and the Finally block skips
                ' Close.
                Reader = New Database.MostRecentlyUsed.LoadMostRecentlyUsedFileFoldersOutlookMRU(LoadMostRecentlyUsedFileFoldersOutlook_DR(numberOfFileFolders))
                While Reader.Read
                    mru = Nothing
                    ' Maps the row's type id to the concrete item class. Each branch passes
                    ' DatabaseProvider so the item can load further data later.
                    Select Case Reader.MostRecentlyUsedId
                        Case MostRecentlyUsedId.Document
                            mru = New MostRecentlyUsedDocument(DatabaseProvider)
                        Case MostRecentlyUsedId.File
                            mru = New MostRecentlyUsedFile(DatabaseProvider)
                        Case MostRecentlyUsedId.Template
                            mru = New MostRecentlyUsedTemplate(DatabaseProvider)
                        Case MostRecentlyUsedId.Search
                            mru = New MostRecentlyUsedMetaFields(DatabaseProvider)
                        Case MostRecentlyUsedId.FileOutlook
                            mru = New MostRecentlyUsedFileOutlook(DatabaseProvider)
                        Case MostRecentlyUsedId.FileFolderOutlook
                            mru = New MostRecentlyUsedFileFolderOutlook(DatabaseProvider)
                        Case MostRecentlyUsedId.FileType
                            mru = New MostRecentlyUsedFileType(DatabaseProvider)
                        Case MostRecentlyUsedId.SearchCriteria
                            mru = New MostRecentlyUsedSearchCriteria(DatabaseProvider)
                    End Select
                    ' Leaving this out would pass Nothing to FillProperties and fail there with a
                    ' less helpful error.
                    If mru Is Nothing Then Throw New System.Exception("Unknown type")
                    FillProperties(mru, Reader)
                    Result.Add(mru)
                End While
            Finally
                ' Reader is Nothing when the query itself failed. Closing the reader also closes
                ' the connection, because the helper opened it with CloseConnection.
                If Reader IsNot Nothing Then
                    Reader.Close()
                End If
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Fills the few columns this query returns. MostRecentlyUsedType is set to
        ''' FileFolderOutlook whatever the row's id was, so the Select below always takes its first
        ''' branch.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As MostRecentlyUsedBaseItem, ByVal dr As LoadMostRecentlyUsedFileFoldersOutlookMRU)
            ObjectData.LastUsed = dr.LastUsed
            ObjectData.MostRecentlyUsedType = MostRecentlyUsedId.FileFolderOutlook
            ObjectData.RecordId = dr.RecordId
            ' The DirectCast succeeds only for items created as MostRecentlyUsedFileFolderOutlook.
            ' Any other item class reaching this branch throws InvalidCastException.
            Select Case ObjectData.MostRecentlyUsedType
                Case MostRecentlyUsedId.FileFolderOutlook
                    DirectCast(ObjectData, MostRecentlyUsedFileFolderOutlook).FileId = dr.FileId
                Case Else ' do nothing
            End Select
        End Sub

        ''' <summary>
        ''' Opens a connection and runs MostRecentlyUsed_SelectFileFolderOutlookMRU for the current
        ''' user with a row limit. The caller owns the returned reader and must close it, which also
        ''' closes the connection.
        ''' </summary>
        Private Function LoadMostRecentlyUsedFileFoldersOutlook_DR(ByVal numberOfFiles As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim Connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New Microsoft.Data.SqlClient.SqlCommand("MostRecentlyUsed_SelectFileFolderOutlookMRU", Connection)
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.UserId
            Command.Parameters.Add("@number", SqlDbType.Int).Value = numberOfFiles
            Command.CommandType = CommandType.StoredProcedure
            Connection.Open()
            Try
                ' CloseConnection ties the connection's lifetime to the reader, because the
                ' connection object is not kept anywhere else.
                Return Command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' Without this, a failed ExecuteReader would leave an opened connection that
                ' nothing could reach to close. The Throw keeps the original exception for the
                ' caller.
                Connection.Dispose()
                Throw
            End Try
        End Function
#End Region

#Region "Load Most Recently used Documents and Files"

        ''' <summary>
        ''' Loads recent documents only. It passes 0 as the file count to the shared procedure and
        ''' builds a MostRecentlyUsedDocument for each row without looking at the row's type id.
        ''' </summary>
        Public Overrides Function LoadMostRecentlyUsedDocuments(ByVal numberOfDocuments As Integer, ByVal includeAgendaItems As Boolean) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Result As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Reader As Database.MostRecentlyUsed.LoadMRUDocumentsAndFiles

            Try
                ' includeAgendaItems is passed through as the @IncludeAgendaItems bit parameter.
                Reader = New Database.MostRecentlyUsed.LoadMRUDocumentsAndFiles(LoadMostRecentlyUsedDocumentsAndFiles_DR(numberOfDocuments, 0, includeAgendaItems))
                While Reader.Read
                    Dim MRU As New MostRecentlyUsedDocument(DatabaseProvider)
                    FillProperties(MRU, Reader)
                    Result.Add(MRU)
                End While
            Finally
                If Reader IsNot Nothing Then
                    Reader.Close()
                End If
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Loads recent documents and files together. numberOfDocuments and numberOfFiles are
        ''' separate limits sent to MostRecentlyUsed_SelectMRU, and agenda items are never included
        ''' here.
        ''' </summary>
        Public Overrides Function LoadMostRecentlyUsedDocumentsAndFiles(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Result As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Reader As Database.MostRecentlyUsed.LoadMRUDocumentsAndFiles
            Dim mru As MostRecentlyUsedBaseItem

            Try
                Reader = New Database.MostRecentlyUsed.LoadMRUDocumentsAndFiles(LoadMostRecentlyUsedDocumentsAndFiles_DR(numberOfDocuments, numberOfFiles, False))
                While Reader.Read
                    mru = Nothing
                    ' Only Document, File and Template are accepted. Any other type id from this
                    ' procedure, such as Search, ends the load with the exception below.
                    Select Case Reader.MostRecentlyUsedType
                        Case MostRecentlyUsedId.Document
                            mru = New MostRecentlyUsedDocument(DatabaseProvider)
                        Case MostRecentlyUsedId.File
                            mru = New MostRecentlyUsedFile(DatabaseProvider)
                        Case MostRecentlyUsedId.Template
                            mru = New MostRecentlyUsedTemplate(DatabaseProvider)
                    End Select
                    If mru Is Nothing Then Throw New System.Exception("Unknown type")
                    FillProperties(mru, Reader)
                    Result.Add(mru)
                End While
            Finally
                If Reader IsNot Nothing Then
                    Reader.Close()
                End If
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Copies a MostRecentlyUsed_SelectMRU row into an item. Fields shared by every item are
        ''' set first, then fields specific to documents or files. Template items receive only the
        ''' shared fields, because the Select has no Template branch.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As MostRecentlyUsedBaseItem, ByVal dr As Database.MostRecentlyUsed.LoadMRUDocumentsAndFiles)
            With ObjectData
                .LastUsed = dr.LastUsed
                ' Type is taken from the row here, while the caller chose the class from the same
                ' column, so the DirectCasts below match the created class.
                .MostRecentlyUsedType = CType(dr.MostRecentlyUsedType, MostRecentlyUsedId)
                If .MostRecentlyUsedType = MostRecentlyUsedId.File Then
                    ' Names of file items are built from the raw name, number and pattern by
                    ' OUItemNameFormatter. Every other type keeps the raw name, and documents may
                    ' have their extension added below.
                    .DisplayName = Model.HierachyItems.Organization.OUItemNameFormatter.GetFileName(dr.DisplayName, dr.Number, dr.DisplayNamePattern)
                Else
                    .DisplayName = dr.DisplayName
                End If
                .RecordId = dr.recordid
                .RecordString = dr.recordString
                .ParentId = dr.ParentId
                .ParentType = CType(dr.ParentType, NodeType)
                .IsOffline = dr.IsOffline
                ' FullOffline is read only for offline items; an online item always has
                ' OfflineState.NotSet.
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, OfflineState)
                Else
                    .OfflineState = OfflineState.NotSet
                End If
                .TypeName = dr.TypeName
                .TypeId = dr.TypeId
                .StatusId = dr.Status
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = CType(dr.PermissionRootTableId, TableId)
            End With

            ' The casts in each branch depend on the caller having created the class that matches
            ' MostRecentlyUsedType.
            Select Case ObjectData.MostRecentlyUsedType
                Case MostRecentlyUsedId.Document
                    With DirectCast(ObjectData, MostRecentlyUsedDocument)
                        .CheckedOutToUserId = dr.CheckedOutToUserId
                        ' Summary prefers the description and falls back to the summary column
                        ' when the description is Nothing or empty. For example, Description ""
                        ' and summary "Q3 notes" give Summary "Q3 notes".
                        If String.IsNullOrEmpty(dr.Description) Then
                            .Summary = dr.summary
                        Else
                            .Summary = dr.Description
                        End If
                        .FileId = dr.FileId
                        .FileSize = dr.FileSize
                        .HasAttachment = dr.HasAttachment
                        .HasAttachments = dr.HasAttachments
                        .Extension = dr.Extension
                        .MajorVersion = dr.MajorVersion
                        .MinorVersion = dr.MinorVersion
                        .AttachmentCount = dr.AttachmentCount
                        ' A user id of 0 means the document is not checked out, so no user lookup
                        ' is made. Each checked-out row causes its own LoadById call.
                        If dr.CheckedOutToUserId <> 0 Then
                            .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckedOutToUserId)
                        End If
                        .ReadOnlyExtension = dr.ReadOnlyExtension
                        .Link = dr.Link
                        .LinkType = CType(dr.LinkType, LinkType)
                        .Number = dr.Number
                        .Title = dr.DisplayName
                        .Extension = dr.Extension
                        ' Title keeps the bare name while DisplayName gets the extension appended
                        ' directly with no separator. For example, a name "Report" and an
                        ' extension ".docx" become "Report.docx" when NeedShowExtension allows it.
                        If Model.Document.NeedShowExtension(.Extension) Then
                            .DisplayName &= .Extension
                        End If
                        .CheckOutDate = dr.CheckOutDate
                        .Description = dr.Description
                        .Created = dr.Created
                        .LastEdited = dr.LastEdited
                        .DocumentType = CType(dr.DocumentType, Enums.DocumentType)
                        .CreatedBy = dr.CreatedBy
                        .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
                        ' Linked documents are never shown as offline. This must stay after the
                        ' shared block, because it overrides IsOffline and OfflineState set there.
                        If .IsLinkedDocument Then
                            .IsOffline = False
                            .OfflineState = OfflineState.NotSet
                        End If
                        .HasShortcut = dr.HasShortcut
                        .FileStatusId = dr.FileStatusId
                        .PACReferenceId = dr.PACReferenceId
                        .AgendaItemId = dr.AgendaItemId
                        ' The agenda item is loaded only for a positive id, one LoadById call per
                        ' such row. The False argument is passed to the AgendaItem property as it
                        ' stands.
                        If .AgendaItemId > 0 Then
                            .AgendaItem(False) = DatabaseProvider.AgendaItem.LoadById(.AgendaItemId)
                        End If
                        .UseAsSource = dr.UseAsSource
                        .Locked = dr.Locked
                        .ParentFileIsLocked = dr.ParentFileIsLocked
                        .OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
                        .SigningRoleTypeId = dr.SigningRoleTypeId
                        .SkipRequestSigningForm = dr.SkipRequestSigningForm
                        .SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
                        .IsInProcessSigning = dr.IsInProcessSigning
                        .IsInFavourites = dr.IsInFavourites
                        .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                        .CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)
                        .OneDriveId = dr.OneDriveId
                        .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                    End With
                ' File items receive their own Title, Status and icon ids. DisplayName was already
                ' formatted from the number and pattern in the shared block.
                Case MostRecentlyUsedId.File
                    With DirectCast(ObjectData, MostRecentlyUsedFile)
                        .Summary = dr.summary
                        .SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
                        .Number = dr.Number
                        .DisplayNamePattern = dr.DisplayNamePattern
                        .Title = dr.DisplayName
                        .Description = dr.Description
                        .Status = dr.Status
                        .FileId = dr.FileId
                        .CreatedBy = dr.CreatedBy
                        .HasChildren = dr.HasChildren
                        .HasDocuments = dr.HasDocuments
                        .HasShortcut = dr.HasShortcut
                        .HasWebPage = dr.HasWebPage
                        .PACReferenceId = dr.PACReferenceId
                        .HasAgendaFolder = dr.HasAgendaFolder
                        .IsInFavourites = dr.IsInFavourites
                        .Locked = dr.Locked
                        .FileTypeIconId = dr.FileTypeIconId
                        .FileStatusIconId = dr.FileStatusIconId
                    End With
            End Select
        End Sub

        ''' <summary>
        ''' Runs MostRecentlyUsed_SelectMRU with separate document and file limits and the agenda
        ''' flag. Like the other _DR helpers, it hands back an open reader that owns its connection.
        ''' </summary>
        Private Function LoadMostRecentlyUsedDocumentsAndFiles_DR(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer, ByVal includeAgendaItems As Boolean) As Microsoft.Data.SqlClient.SqlDataReader
            Dim Connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New Microsoft.Data.SqlClient.SqlCommand("MostRecentlyUsed_SelectMRU", Connection)
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.UserId
            Command.Parameters.Add("@DocumentRecords", SqlDbType.Int).Value = numberOfDocuments
            Command.Parameters.Add("@FileRecords", SqlDbType.Int).Value = numberOfFiles
            Command.Parameters.Add("@IncludeAgendaItems", SqlDbType.Bit).Value = includeAgendaItems
            Command.CommandType = CommandType.StoredProcedure
            Connection.Open()
            Try
                Return Command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                Connection.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads the user's favourite documents and files, using the same type dispatch as the
        ''' recent list but a different procedure and reader class.
        ''' </summary>
        Public Overrides Function LoadFavouriteDocumentsAndFiles(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Result As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            ' When both limits are zero or negative, an empty list is returned without opening a
            ' connection.
            If numberOfDocuments <= 0 AndAlso numberOfFiles <= 0 Then Return Result
            Dim Reader As LoadFavouriteDocumentsAndFilesSPWrapper
            Dim mru As MostRecentlyUsedBaseItem

            Try
                ' The Finally block below still runs when this line throws, and Reader is then
                ' Nothing.
                Reader = New Database.MostRecentlyUsed.LoadFavouriteDocumentsAndFilesSPWrapper(LoadFavouriteDocumentsAndFiles_DR(numberOfDocuments, numberOfFiles))
                While Reader.Read
                    mru = Nothing
                    Select Case Reader.MostRecentlyUsedType
                        Case MostRecentlyUsedId.Document
                            mru = New MostRecentlyUsedDocument(DatabaseProvider)
                        Case MostRecentlyUsedId.File
                            mru = New MostRecentlyUsedFile(DatabaseProvider)
                        Case MostRecentlyUsedId.Template
                            mru = New MostRecentlyUsedTemplate(DatabaseProvider)
                    End Select
                    If mru Is Nothing Then Throw New System.Exception("Unknown type")
                    FillProperties(mru, Reader)
                    Result.Add(mru)
                End While
            Finally
                If Reader IsNot Nothing Then
                    Reader.Close()
                End If
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Fills items from the favourites reader. The mapping is the same as for the recent list,
        ''' except that RecordString and HasAttachments are not set here.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As MostRecentlyUsedBaseItem, ByVal dr As LoadFavouriteDocumentsAndFilesSPWrapper)
            With ObjectData
                .LastUsed = dr.LastUsed
                ' As in the recent-list overload, the type comes from the same column the caller
                ' used to pick the class, which keeps the DirectCasts below valid.
                .MostRecentlyUsedType = CType(dr.MostRecentlyUsedType, MostRecentlyUsedId)
                If .MostRecentlyUsedType = MostRecentlyUsedId.File Then
                    .DisplayName = Model.HierachyItems.Organization.OUItemNameFormatter.GetFileName(dr.DisplayName, dr.Number, dr.DisplayNamePattern)
                Else
                    .DisplayName = dr.DisplayName
                End If
                .RecordId = dr.recordid
                .ParentId = dr.ParentId
                .ParentType = CType(dr.ParentType, NodeType)
                .IsOffline = dr.IsOffline
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, OfflineState)
                Else
                    .OfflineState = OfflineState.NotSet
                End If
                .TypeName = dr.TypeName
                .TypeId = dr.TypeId
                .StatusId = dr.Status
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = CType(dr.PermissionRootTableId, TableId)
            End With

            ' Branches match the recent-list overload: Document and File get their specific
            ' fields, and Template keeps only the shared ones.
            Select Case ObjectData.MostRecentlyUsedType
                Case MostRecentlyUsedId.Document
                    With DirectCast(ObjectData, MostRecentlyUsedDocument)
                        .CheckedOutToUserId = dr.CheckedOutToUserId
                        If String.IsNullOrEmpty(dr.Description) Then
                            .Summary = dr.summary
                        Else
                            .Summary = dr.Description
                        End If
                        .FileId = dr.FileId
                        .FileSize = dr.FileSize
                        .HasAttachment = dr.HasAttachment
                        .Extension = dr.Extension
                        .MajorVersion = dr.MajorVersion
                        .MinorVersion = dr.MinorVersion
                        .AttachmentCount = dr.AttachmentCount
                        ' No user lookup is made for a user id of 0. Any other id loads the
                        ' checked-out user through the base Provider.
                        If dr.CheckedOutToUserId <> 0 Then
                            .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckedOutToUserId)
                        End If
                        .ReadOnlyExtension = dr.ReadOnlyExtension
                        .Link = dr.Link
                        .LinkType = CType(dr.LinkType, LinkType)
                        .Number = dr.Number
                        .Title = dr.DisplayName
                        .Extension = dr.Extension
                        If Model.Document.NeedShowExtension(.Extension) Then
                            .DisplayName &= .Extension
                        End If
                        .CheckOutDate = dr.CheckOutDate
                        .Description = dr.Description
                        .Created = dr.Created
                        .LastEdited = dr.LastEdited
                        .DocumentType = CType(dr.DocumentType, Enums.DocumentType)
                        .CreatedBy = dr.CreatedBy
                        .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
                        ' Offline flags set in the shared block are cleared for linked documents,
                        ' so this step must follow that block.
                        If .IsLinkedDocument Then
                            .IsOffline = False
                            .OfflineState = OfflineState.NotSet
                        End If
                        .HasShortcut = dr.HasShortcut
                        .FileStatusId = dr.FileStatusId
                        .PACReferenceId = dr.PACReferenceId
                        .AgendaItemId = dr.AgendaItemId
                        ' One agenda item load per row with a positive AgendaItemId.
                        If .AgendaItemId > 0 Then
                            .AgendaItem(False) = DatabaseProvider.AgendaItem.LoadById(.AgendaItemId)
                        End If
                        .UseAsSource = dr.UseAsSource
                        .Locked = dr.Locked
                        .ParentFileIsLocked = dr.ParentFileIsLocked
                        .OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
                        .SigningRoleTypeId = dr.SigningRoleTypeId
                        .SkipRequestSigningForm = dr.SkipRequestSigningForm
                        .SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
                        .IsInProcessSigning = dr.IsInProcessSigning
                        .IsInFavourites = dr.IsInFavourites
                        .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                        .CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)
                        .OneDriveId = dr.OneDriveId
                        .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                    End With
                Case MostRecentlyUsedId.File
                    With DirectCast(ObjectData, MostRecentlyUsedFile)
                        .Summary = dr.summary
                        .SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
                        .Number = dr.Number
                        .DisplayNamePattern = dr.DisplayNamePattern
                        .Title = dr.DisplayName
                        .Description = dr.Description
                        .Status = dr.Status
                        .FileId = dr.FileId
                        .CreatedBy = dr.CreatedBy
                        .HasChildren = dr.HasChildren
                        .HasDocuments = dr.HasDocuments
                        .HasShortcut = dr.HasShortcut
                        .HasWebPage = dr.HasWebPage
                        .PACReferenceId = dr.PACReferenceId
                        .HasAgendaFolder = dr.HasAgendaFolder
                        .IsInFavourites = dr.IsInFavourites
                        .Locked = dr.Locked
                        .FileTypeIconId = dr.FileTypeIconId
                        .FileStatusIconId = dr.FileStatusIconId
                    End With
            End Select
        End Sub

        ''' <summary>
        ''' Runs MostRecentlyUsed_SelectFavourites for the current user with separate document and
        ''' file limits. CommandType is set in the initializer, before the parameters are added.
        ''' </summary>
        Private Function LoadFavouriteDocumentsAndFiles_DR(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim Connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New Microsoft.Data.SqlClient.SqlCommand("MostRecentlyUsed_SelectFavourites", Connection) With {.CommandType = CommandType.StoredProcedure}
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.Provider.UserId
            Command.Parameters.Add("@NumberOfDocuments", SqlDbType.Int).Value = numberOfDocuments
            Command.Parameters.Add("@NumberOfFiles", SqlDbType.Int).Value = numberOfFiles
            ' The connection is opened before the Try, so only a failure in ExecuteReader reaches
            ' the Catch that disposes it.
            Connection.Open()
            Try
                Return Command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                Connection.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads the most frequently used documents and files with the same dispatch and cleanup
        ''' pattern as the recent and favourite lists, reading rows through
        ''' LoadMFUDocumentsAndFiles.
        ''' </summary>
        Public Overrides Function LoadMostFrequentlyUsedDocumentsAndFiles(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Result As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            Dim Reader As Database.MostRecentlyUsed.LoadMFUDocumentsAndFiles
            Dim mru As MostRecentlyUsedBaseItem

            Try
                ' The reader wraps what LoadMostFrequentlyUsedDocumentsAndFiles_DR returns.
                ' Closing the wrapper in Finally is what releases the query.
                Reader = New Database.MostRecentlyUsed.LoadMFUDocumentsAndFiles(LoadMostFrequentlyUsedDocumentsAndFiles_DR(numberOfDocuments, numberOfFiles))
                While Reader.Read
                    mru = Nothing
                    Select Case Reader.MostRecentlyUsedType
                        Case MostRecentlyUsedId.Document
                            mru = New MostRecentlyUsedDocument(DatabaseProvider)
                        Case MostRecentlyUsedId.File
                            mru = New MostRecentlyUsedFile(DatabaseProvider)
                        Case MostRecentlyUsedId.Template
                            mru = New MostRecentlyUsedTemplate(DatabaseProvider)
                    End Select
                    If mru Is Nothing Then Throw New System.Exception("Unknown type")
                    ' Which FillProperties overload runs is decided at compile time from the
                    ' reader's declared type.
                    FillProperties(mru, Reader)
                    Result.Add(mru)
                End While
            Finally
                If Reader IsNot Nothing Then
                    Reader.Close()
                End If
            End Try
            Return Result
        End Function

#End Region

    End Class
End Namespace
