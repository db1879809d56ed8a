' Reads and updates the organization hierarchy in SQL Server through stored procedures. It renames
' items, counts duplicate document names, and loads daily mail attachments, agenda attachments and
' journal contents as hierarchy item objects. Each loader follows the same pattern. A private
' `_DR` method opens a connection and returns a `SqlDataReader` built with
' `CommandBehavior.CloseConnection`. The public method wraps that reader in a typed row class and
' reads it row by row. A `FillProperties` overload, chosen by the wrapper type, maps each row. The
' wrapper is closed in `Finally`, which releases the connection together with the reader.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database

    Partial Public Class OrganizationHierachy
        Inherits Fundamentals.Model.Providers.OrganizationHierachy

        ''' <summary>
        ''' Backing field for the lazily loaded `License` property; stays Nothing until that
        ''' property is first read.
        ''' </summary>
        Private _License As Fundamentals.Model.License.License
        Private Const SearchResultsCustomPropertiesThreadCount As Integer = 5

        Public Shared FieldsCashe As New GartaNiaDictionary(Of String, GartaNia.Fundamentals.Model.MetaForms.Field)

        Shared EmailFolder_FieldToIgnoreWithoutValue As New List(Of String)({"outlookTo", "outlookFrom",
                                                                             ColumnViewDedicatedField.ShortenFrom.ToString})

        ''' <summary>
        ''' The provider handed to the base class is what `DatabaseProvider` and `Provider` return
        ''' later, and it supplies the connection string and user id for every query here.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)

        End Sub

        ''' <summary>
        ''' Returns the inherited `Provider` under the database `Provider` type, so
        ''' `ConnectionString` and `UserId` can be reached from this class.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Loads the license on first access with an unknown key type and an empty key, then reuses
        ''' the cached instance; if `GetLicense` returns Nothing, the next access tries again.
        ''' </summary>
        Private ReadOnly Property License As Fundamentals.Model.License.License
            Get
                If _License Is Nothing Then
                    _License = Fundamentals.Model.License.License.GetLicense(Me.DatabaseProvider, Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown, String.Empty)
                End If
                Return _License
            End Get
        End Property

        ''' <summary>
        ''' Loads the setting on every access, with no caching. The value must be a
        ''' `DropDownValueNew` or the `DirectCast` throws, and the `TypeSetting.UserSetting` entry
        ''' is the one returned.
        ''' </summary>
        Private ReadOnly Property SortingType As SettingDropDownItemNew
            Get
                Return DirectCast(GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(Me.DatabaseProvider, SettingEnum.SortingType), DropDownValueNew)(TypeSetting.UserSetting)
            End Get
        End Property


#Region "Delete"
        Public Overrides Sub Delete(ByVal hierachyItem As HierachyItems.Organization.OrganizationItem)

        End Sub
#End Region

#Region "Rename"

        ''' <summary>
        ''' The type is normalized first so that the stored procedure and the document check below
        ''' both see the mapped value; for example, a `SubFile` rename is saved as a `Document` and
        ''' also triggers the agenda title sync.
        ''' </summary>
        Public Overrides Sub SaveName(ByVal itemId As Integer, ByVal itemType As NodeType, ByVal newName As String)
            itemType = FixOuItemType(itemType)
            Dim Connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim Command As SqlCommand = New SqlCommand("OrganizationHierachy_SaveName", Connection)
            Command.Parameters.Add("@ItemId", SqlDbType.Int).Value = itemId
            Command.Parameters.Add("@ItemType", SqlDbType.Int).Value = itemType
            Command.Parameters.Add("@NewName", SqlDbType.NVarChar, 255).Value = newName
            Command.Parameters.Add("@UserId", SqlDbType.NVarChar, 255).Value = Me.DatabaseProvider.UserId
            Command.CommandType = CommandType.StoredProcedure
            ' The connection is closed even if the procedure throws; the exception then
            ' propagates, and the agenda item title is left unchanged.
            Try
                Connection.Open()
                Command.ExecuteNonQuery()
            Finally
                Connection.Close()
            End Try
            ' A renamed document that belongs to an agenda item gets the same title on that agenda
            ' item, so both names stay in step. The document is loaded with every optional load
            ' flag off, and the agenda item is saved without a history action.
            If itemType = NodeType.Document Then
                Dim objDocument As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(Me.DatabaseProvider, itemId, False, False, False, False, False, False, False)
                If objDocument IsNot Nothing AndAlso objDocument.AgendaItemId > 0 AndAlso objDocument.AgendaItem(True) IsNot Nothing Then
                    objDocument.AgendaItem(True).Title = newName
                    objDocument.AgendaItem(True).Save(False, AgendaItemHistoryAction.None)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Maps `SubFile` to `Document` and `SubFolder` to `File`, and returns every other type
        ''' unchanged; this lets sub-level node types be stored under their base kind.
        ''' </summary>
        Public Shared Function FixOuItemType(itemType As NodeType) As NodeType
            If itemType = NodeType.SubFile Then
                itemType = NodeType.Document
            ElseIf itemType = NodeType.SubFolder Then
                itemType = NodeType.File
            End If
            Return itemType
        End Function
#End Region

#Region "Load Child Items by Parent"
        ''' <summary>
        ''' The count comes from the stored procedure's return value, not from a result set. A
        ''' parameter with `ParameterDirection.ReturnValue` is registered before execution and read
        ''' afterwards.
        ''' </summary>
        Public Overrides Function LoadDuplicateDocumentNamesCountByParent(ByVal parentId As Integer, ByVal parentType As NodeType,
                                                                  ByVal nameToCheck As String, ByVal extension As String) As Integer

            Dim connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand("OrganizationHierachy_LoadDuplicateDocumentNamesCountByParent", connection)
            Try
                command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
                command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
                ' No size is given for these `NVarChar` parameters, so the size is taken from the
                ' values passed in.
                command.Parameters.Add("@nameToCheck", SqlDbType.NVarChar).Value = nameToCheck
                command.Parameters.Add("@extension", SqlDbType.NVarChar).Value = extension
                command.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure
                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()
            Finally
                connection.Close()
            End Try

            ' The return value stays on the command's parameter after the connection is closed, so
            ' it can be read here; the Object is converted implicitly to `Integer`.
            Return command.Parameters("@ReturnValue").Value
        End Function


        ''' <summary>
        ''' Forwards to the full overload with neutral arguments: zeros, `NodeType.Undefined`, False
        ''' flags, empty strings, Nothing references, `EmailGroupType.Undefined` and the regular
        ''' folder type.
        ''' </summary>
        Public Overrides Function LoadDocumentsByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)
            Return LoadDocumentsByParent(parentId, parentType,
                                         0, 0, 0, NodeType.Undefined, False, Nothing, Nothing, False, "", "", 0, 0, 0, "", Nothing, Nothing, "",
                                         EmailGroupType.Undefined, 0, False, False, False, False, Nothing, GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Regular, False, False)
        End Function

        ''' <summary>
        ''' Builds one `Document` item per attachment row and hangs each one under the requested
        ''' parent. The document's real location is kept in `RealParentId` and `RealParentType`. The
        ''' list is then sorted by display name.
        ''' </summary>
        Public Overrides Function LoadDailyMailAttachmentsByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal isParentJournalized As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)
            Dim issueInformations As GartaNiaObjectList(Of HierachyItems.HierarchyItem) = New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim LoadDailyMailAttachments As LoadDailyMailAttachments
            Try
                ' Permissions are not checked for this load; False is passed as
                ' `@CheckPermissions`.
                LoadDailyMailAttachments = New LoadDailyMailAttachments(Me.LoadDailyMailAttachments_DR(parentId, parentType, False))
                While LoadDailyMailAttachments.Read()
                    Dim issueInformation As New HierachyItems.Organization.Document(Me.DatabaseProvider)
                    ' `FillProperties` sets `ParentId` and `ParentType` from the row, which is the
                    ' document's real parent. The lines below copy those into the `RealParent`
                    ' fields, then overwrite `ParentId` and `ParentType` with the daily mail
                    ' parent that was asked for.
                    Me.FillProperties(issueInformation, LoadDailyMailAttachments)
                    issueInformation.RealParentType = LoadDailyMailAttachments.NodeType
                    issueInformation.RealParentId = LoadDailyMailAttachments.RefNodeId
                    issueInformation.ParentId = parentId
                    issueInformation.ParentType = parentType
                    issueInformation.IsShortCut = False
                    ' The flag is only ever set to True here, never cleared, so attachments of a
                    ' journalized daily mail keep the default value of a new `Document`.
                    If isParentJournalized = False Then
                        issueInformation.IsAttachmentToNotJournalizedDailyMail = True
                    End If

                    issueInformations.Add(issueInformation)
                End While
            Finally
                ' If creating the reader throws, the variable is still Nothing; this check avoids
                ' a null call in `Finally`.
                If LoadDailyMailAttachments IsNot Nothing Then
                    LoadDailyMailAttachments.Close()
                End If
            End Try
            ' The sort runs once after all rows are read, using the property name `DisplayName`,
            ' so the stored procedure's row order is not kept.
            issueInformations.Sort("DisplayName", System.ComponentModel.ListSortDirection.Ascending)
            Return issueInformations
        End Function


        ''' <summary>
        ''' Maps one daily mail attachment row onto a `Document` and runs several extra queries for
        ''' each row: three user lookups, a path lookup when the document is journalized, and a
        ''' daily mail list lookup. The cost therefore grows with the number of rows.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document, ByVal dr As LoadDailyMailAttachments)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId 'e.g. 4711
                .ParentType = dr.NodeType 'e.g type = File = 3
                .DisplayName = dr.Title
                .CheckedOutToId = dr.CheckOutTo
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
                .Extension = dr.Extension
                .Created = dr.Created
                ' The row's name is passed as a fallback to `UserInformation.LoadById`, and the
                ' resolved `DisplayName` is stored instead of the raw column.
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.Document
                ' A non-empty `Description` takes priority; `Summary` is used only when
                ' `Description` is null or empty.
                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else : .Summary = dr.Description
                End If
                .FileId = dr.FileId
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .Number = dr.Number
                .Published = dr.Published
                .IsOffline = dr.IsOffline
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .ImageSize = dr.ImageSize
                .Deleted = False
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .TypeName = dr.TypeName
                .HasNotes = dr.HasNotes
                .Link = dr.Link
                .LinkType = dr.LinkType
                .DocumentTypeId = dr.DocumentTypeId
                .TasksCount = dr.TasksCount

                'Set OfflineState
                If .IsOffline = True Then
                    ' `FullOffline` is only read when the document is offline; otherwise the state
                    ' is reset to `NotSet`.
                    .OfflineState = dr.FullOffline
                Else : .OfflineState = OfflineState.NotSet
                End If

                ' A path is only built for documents that belong to a file (`FileId > 0`); for all
                ' others, `Path` keeps whatever value it had.
                If .FileId > 0 Then
                    .Path = String.Empty

                    Dim pathElements As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.PathElement) = Fundamentals.Model.PathElement.GetPath(Me.DatabaseProvider, .Id, NodeType.Document)
                    If pathElements IsNot Nothing AndAlso pathElements.Count > 0 Then
                        'Path zusammenfügen
                        For i As Integer = 0 To pathElements.Count - 1
                            Dim pathElement As Fundamentals.Model.PathElement = pathElements(i)
                            ' Path elements are joined with backslashes, and the first element is
                            ' dropped unless it is the general archive. For example, elements
                            ' [Org, Archive A, File 1] with Org not the general archive give
                            ' "Archive A\File 1". A single such element gives an empty path.
                            If i = 0 AndAlso Not pathElement.IsGeneralArchive Then 'Wenn der erste Pfad Element nicht das General Archive ist, das erste Element nicht hinzufügen
                                Continue For
                            End If
                            .Path = .Path & pathElement.Name
                            ' The separator is added after every element except the last index;
                            ' because only index 0 can be skipped, the path never starts with a
                            ' backslash.
                            If i <> pathElements.Count - 1 Then
                                .Path = .Path & "\"
                            End If
                        Next
                    End If

                End If

                .FileStatusId = dr.FileStatus
                .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.Document
                .DocumentType = dr.Type
                ' `ParentType` still holds the row's real parent type at this point, because the
                ' caller overwrites it only after `FillProperties` returns. A template whose real
                ' parent is a document is marked as a merge source template.
                If dr.Type = Enums.DocumentType.Template AndAlso .ParentType = NodeType.Document Then
                    .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
                End If
                .StatusId = dr.Status
                .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
                .OutlookItemKind = dr.OutlookItemKind
                .HasShortcut = dr.HasShortcut
                .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                .Confidential = dr.Confidential
                ' Journalized is derived from the presence of a file id rather than read from a
                ' column.
                .IsJournalized = (.FileId > 0)

                ' Both strings are reset first, so documents without daily mail lists show empty
                ' strings rather than stale values.
                .DailyMailUsersString = String.Empty
                .DailyMailGroupsString = String.Empty
                Dim dailyMailLists As Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart) = Global.GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.LoadDailyMailByDocumentId(Me.DatabaseProvider, .Id)
                If dailyMailLists IsNot Nothing AndAlso dailyMailLists.Count > 0 Then
                    Dim userDailyMailLists As Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart) = Global.GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.GetAssignedUsersParts(dailyMailLists)
                    If userDailyMailLists IsNot Nothing AndAlso userDailyMailLists.Count > 0 Then
                        ' User names are joined as "name; " and the trailing separator is then cut
                        ' off; for example, "A; B; " becomes "A; B". The length check prevents
                        ' `Substring` from failing on a shorter string.
                        For Each u As Fundamentals.Model.MailList.DocumentMailListPart In userDailyMailLists
                            .DailyMailUsersString = .DailyMailUsersString & u.DisplayName & "; "
                        Next
                        If .DailyMailUsersString.Length > 2 Then .DailyMailUsersString = .DailyMailUsersString.Substring(0, .DailyMailUsersString.Length - 2).Trim()
                    End If
                    ' Only a single group part is taken from the lists, and its display name
                    ' becomes the whole groups string.
                    Dim groupDailyMailList As Fundamentals.Model.MailList.DocumentMailListPart = Global.GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.GetAssignedGroupPart(dailyMailLists)
                    If groupDailyMailList IsNot Nothing Then
                        .DailyMailGroupsString = groupDailyMailList.DisplayName
                    End If
                End If

            End With
            With ObjectData
                .Length = dr.Length 'needed for IdentityValue
                .IdentityValue = dr.IdentityValue
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked

            End With

        End Sub

        ''' <summary>
        ''' Opens the connection and hands it over to the returned reader through
        ''' `CommandBehavior.CloseConnection`; the caller owns the reader and must close it to
        ''' release the connection.
        ''' </summary>
        Private Function LoadDailyMailAttachments_DR(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal checkPermissions As Boolean) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim Command As New SqlCommand("OrganizationHierachy_LoadDailyMailAttachments", connection)
            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            Command.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Loads the documents attached to an agenda item. The row's `Sorting` value is stored in
        ''' `RealParentId`, and the list is sorted on that field, so the items come back in agenda
        ''' order rather than by name.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsByParent(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)

            Dim issueInformations As GartaNiaObjectList(Of HierachyItems.HierarchyItem) = New GartaNiaObjectList(Of HierachyItems.HierarchyItem)

            Dim LoadAgendaAttachments As LoadAgendaAttachments
            Try
                LoadAgendaAttachments = New LoadAgendaAttachments(Me.LoadAgendaAttachments_DR(agendaItemId))
                While LoadAgendaAttachments.Read()
                    Dim issueInformation As New HierachyItems.Organization.Document(Me.DatabaseProvider)
                    Me.FillProperties(issueInformation, LoadAgendaAttachments)
                    issueInformation.RealParentId = LoadAgendaAttachments.Sorting

                    issueInformations.Add(issueInformation)
                End While
            Finally
                ' The wrapper is Nothing if the reader could not be created, hence the check
                ' before `Close`.
                If LoadAgendaAttachments IsNot Nothing Then LoadAgendaAttachments.Close()
            End Try
            issueInformations.Sort("RealParentId", System.ComponentModel.ListSortDirection.Ascending)
            Return issueInformations
        End Function

        ''' <summary>
        ''' A lighter mapping than the daily mail overload. User names are taken straight from the
        ''' row with no user lookups. No path, offline state, checked-out user or daily mail strings
        ''' are set. The usage type is left as `Document`, with no template check.
        ''' </summary>
        Private Overloads Sub FillProperties(ByRef objectData As HierachyItems.Organization.Document, ByVal dr As LoadAgendaAttachments)
            With objectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = dr.NodeType 'e.g type = File = 3
                .DisplayName = dr.Title
                .CheckedOutToId = dr.CheckOutTo
                .Extension = dr.Extension
                .Created = dr.Created
                .CreatedBy_Name = dr.CreatedBy_Name
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.Document
                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else : .Summary = dr.Description
                End If
                .FileId = dr.FileId
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .Number = dr.Number
                .Published = dr.Published
                .ImageSize = dr.ImageSize
                .Deleted = False
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .TypeName = dr.TypeName
                .HasNotes = dr.HasNotes
                .Link = dr.Link
                .LinkType = dr.LinkType
                .DocumentTypeId = dr.DocumentTypeId
                .TasksCount = dr.TasksCount
                .FileStatusId = dr.FileStatus
                .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.Document
                .DocumentType = dr.Type
                .StatusId = dr.Status
                .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
                .OutlookItemKind = dr.OutlookItemKind
                .HasShortcut = dr.HasShortcut
                .Length = dr.Length 'needed for IdentityValue
                .IdentityValue = dr.IdentityValue
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
            End With

        End Sub
        ''' <summary>
        ''' Returns an open reader that owns its connection; the caller must close it. The current
        ''' user id is passed so the procedure can filter by that user.
        ''' </summary>
        Private Function LoadAgendaAttachments_DR(ByVal agendaItemId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim Command As New SqlCommand("OrganizationHierachy_LoadAgendaAttachmentsByParent", connection)
            Command.Parameters.Add("@AgendaItemId", SqlDbType.Int).Value = agendaItemId
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "Journal"
        ''' <summary>
        ''' Runs three queries one after another for the same journal id: child journal items, then
        ''' files, then documents. Results are appended in that order without sorting, and each
        ''' reader is closed before the next one opens, so only one connection is held at a time.
        ''' </summary>
        Public Overrides Function LoadByItemId(ByVal itemId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)
            Dim result As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)

            'Journal Load
            Dim SelectJournalItemsNyJournalId As OrganizationHierachy.SelectJournalItemsNyJournalId
            Try
                SelectJournalItemsNyJournalId = New OrganizationHierachy.SelectJournalItemsNyJournalId(SelectJournalItemsNyJournalId_DR(itemId))
                While SelectJournalItemsNyJournalId.Read()
                    Dim journal As HierachyItems.Taxonomy.Item
                    ' Rows flagged `Allowed` become `Topic` items; all others become `Folder`
                    ' items. Both are filled by the same taxonomy overload.
                    If SelectJournalItemsNyJournalId.Allowed Then
                        journal = New HierachyItems.Taxonomy.Topic(Me.DatabaseProvider)
                    Else
                        journal = New HierachyItems.Taxonomy.Folder(Me.DatabaseProvider)
                    End If
                    Me.FillProperties(journal, SelectJournalItemsNyJournalId)
                    ' The parent is set to the journal id after filling, because the taxonomy
                    ' mapping does not set a parent.
                    journal.ParentId = itemId
                    result.Add(journal)
                End While
            Finally
                If (SelectJournalItemsNyJournalId IsNot Nothing) Then
                    SelectJournalItemsNyJournalId.Close()
                End If
            End Try

            'Files Load
            Dim SelectFilesByJournalId As OrganizationHierachy.SelectFilesByJournalId
            Try
                SelectFilesByJournalId = New OrganizationHierachy.SelectFilesByJournalId(SelectFilesByJournalId_DR(itemId))
                While SelectFilesByJournalId.Read()
                    Dim file As HierachyItems.Organization.File = New HierachyItems.Organization.File(Me.DatabaseProvider)
                    Me.FillProperties(file, SelectFilesByJournalId)
                    result.Add(file)
                End While
            Finally
                If (SelectFilesByJournalId IsNot Nothing) Then
                    SelectFilesByJournalId.Close()
                End If
            End Try


            'Documents Load
            Dim SelectDocumentsByJournalId As OrganizationHierachy.SelectDocumentsByJournalId
            Try
                SelectDocumentsByJournalId = New OrganizationHierachy.SelectDocumentsByJournalId(SelectDocumentsByJournalId_DR(itemId))
                While SelectDocumentsByJournalId.Read()
                    Dim issueInformation As HierachyItems.Organization.Document = New HierachyItems.Organization.Document(Me.DatabaseProvider)
                    Me.FillProperties(issueInformation, SelectDocumentsByJournalId)
                    result.Add(issueInformation)
                End While
            Finally
                If (SelectDocumentsByJournalId IsNot Nothing) Then
                    SelectDocumentsByJournalId.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Journal documents are typed `NodeType.SubFile`, unlike the daily mail and agenda
        ''' mappings, which use `Document`. `FixOuItemType` maps this back to `Document` when such
        ''' an item is renamed.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document, ByVal dr As SelectDocumentsByJournalId)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId 'e.g. 4711
                .ParentType = dr.NodeType 'e.g type = File = 3
                .DisplayName = dr.Title
                .CheckedOutToId = dr.CheckOutTo
                .Extension = dr.Extension

                .Created = dr.Created
                ' Both user names are resolved through `UserInformation.LoadById`, with the row's
                ' name as the fallback, so each row costs extra lookups.
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .FileSize = dr.FileSize
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.DatabaseProvider, dr.CheckOutTo, "")
                .Type = NodeType.SubFile

                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else : .Summary = dr.Description
                End If
                .FileId = dr.FileId
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .Link = dr.Link
                .LinkType = dr.LinkType
                .DocumentTypeId = dr.DocumentTypeId
                .Number = dr.Number
                .ReadOnlyExtension = dr.ReadOnlyExtension
                ' The offline column is numeric here, so any non-zero value counts as offline.
                .IsOffline = dr.IsOffline <> 0
                .FileStatusId = dr.FileStatus
                'Set OfflineState
                If .IsOffline = True Then
                    .OfflineState = dr.FullOffline
                Else : .OfflineState = OfflineState.NotSet
                End If
                .HasNotes = dr.hasNotes
                .TasksCount = dr.tasksCount
                .StatusId = dr.Status
                .OutlookItemKind = dr.OutlookItemKind
                .DocumentType = dr.Type
                .HasShortcut = dr.HasShortcut
                .AgendaItemId = dr.AgendaItemId
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .IsInProcessSigning = dr.IsInProcessSigning
                .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                .CertifiedBySigning = dr.CertifiedBySigning
                .DateTaken = dr.DateTaken
                .HasAttachment = dr.HasAttachment
                .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
            End With
        End Sub
        ''' <summary>
        ''' Maps a journal file row. The display name is built by `OUItemNameFormatter` from the
        ''' title, number and display name pattern, while `Title` keeps the raw title. The row's
        ''' type feeds `FileTypeId`, and `Summary` comes only from `Description`.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.File, ByVal dr As SelectFilesByJournalId)
            With ObjectData
                .Id = dr.FileID 'e.g. 4711
                .ParentId = dr.RefNodeId 'e.g. 4711
                .ParentType = dr.NodeType 'e.g type = File = 3
                .Title = dr.Title
                .DisplayName = HierachyItems.Organization.OUItemNameFormatter.GetFileName(.Title, dr.Number, dr.DisplayNamePattern)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.File
                .Summary = dr.Description
                .TypeName = dr.TypeName
                .FileTypeId = dr.Type
                .IsOffline = dr.IsOffline <> 0

                'Set OfflineState
                If .IsOffline = True Then
                    .OfflineState = dr.FullOffline
                Else : .OfflineState = OfflineState.NotSet
                End If
                .HasNotes = dr.hasNotes
                .TasksCount = dr.tasksCount
                .StatusId = dr.Status
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                .Locked = dr.Locked
            End With
        End Sub
        ''' <summary>
        ''' Sets only id, alias, description and name on the taxonomy item; `LoadByItemId` assigns
        ''' the parent and chooses the concrete type.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Taxonomy.Item, ByVal dr As SelectJournalItemsNyJournalId)

            With ObjectData
                .Id = dr.JournalId
                .Alias = dr.Alias
                .Description = dr.Description
                .DisplayName = dr.Name
            End With
        End Sub
        ''' <summary>
        ''' Returns an open reader over the journal's documents for the current user; closing the
        ''' reader also closes the connection.
        ''' </summary>
        Private Function SelectDocumentsByJournalId_DR(ByVal JournalId As Integer) As SqlDataReader
            Dim Connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim Command As SqlCommand = New SqlCommand("Document_SelectByJournalId", Connection)
            Command.Parameters.Add("@JournalId", SqlDbType.Int).Value = JournalId
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            Command.CommandType = CommandType.StoredProcedure
            Connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Returns an open reader over the journal's files for the current user; as with the other
        ''' `_DR` methods, the caller must close the reader to release the connection.
        ''' </summary>
        Private Function SelectFilesByJournalId_DR(ByVal JournalId As Integer) As SqlDataReader
            Dim Connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim Command As SqlCommand = New SqlCommand("File_SelectByJournalId", Connection)
            Command.Parameters.Add("@JournalId", SqlDbType.Int).Value = JournalId
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            Command.CommandType = CommandType.StoredProcedure
            Connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

    End Class

End Namespace
