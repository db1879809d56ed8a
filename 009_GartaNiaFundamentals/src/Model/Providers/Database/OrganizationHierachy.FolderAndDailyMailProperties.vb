' Builds hierarchy node objects from stored-procedure result rows and opens readers for several
' hierarchy procedures. Each FillProperties overload copies the current row of a typed row wrapper
' onto one kind of node (file, organizational unit, folder, form, contact, saved search or
' document). Creator and editor names come from the user object that UserInformation.LoadById
' returns for the row's user id, not straight from the row. The _DR functions open a SqlConnection
' and return a reader opened with CommandBehavior.CloseConnection, so closing that reader also
' closes its connection. The public ID loaders wrap such a reader, read every row into a string
' list and close the wrapper in a Finally block.
Imports GartaNia.Fundamentals.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Partial Public Class OrganizationHierachy
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Private Functions"

#Region "Fill Properties"

    ''' <summary>
    ''' Fills a file node from a search result row. Names are resolved through the provider-level
    ''' user lookup, so each call makes two user lookups, one for the creator and one for the last
    ''' editor.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.FileFolder, ByVal dr As PerformSearch_Wrapper)
        With ObjectData
            .Id = dr.recordid
            .ParentId = dr.parentid
            .DisplayName = dr.DisplayName
            .Created = dr.Created
            ' The row's stored creator name is passed along with the id, and the name kept on the
            ' node is the DisplayName of the user object that comes back.
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            ' Type is fixed to File whatever the row holds, while ParentType comes from the row's
            ' NodeType column.
            .Type = NodeType.File
            .IsOffline = dr.IsOffline
            ' OfflineState is taken from the row only when the item is offline. Otherwise it is
            ' forced to NotSet, so a stale row value never shows for an online item.
            If .IsOffline Then
                .OfflineState = dr.OfflineState
            Else
                .OfflineState = OfflineState.NotSet
            End If
            .HasNotes = dr.hasNotes
            ' TasksCount is always reset to zero here rather than read from the row.
            .TasksCount = 0
            .Description = dr.summary
            .FileId = dr.FileId
            ' FolderType is filled from the row's IsImageFolder column.
            .FolderType = dr.IsImageFolder
            .ParentType = dr.NodeType
            .Relevance = dr.score
            .FileStatusId = dr.FileStatus
            .FileFileId = dr.FileFileId
            .FileTitle = dr.FileTitle
            .FileNumber = dr.FileNumber
            .HasNotes = dr.hasNotes
            ' A file counts as having child documents when it has either real child documents or
            ' document shortcuts. For example, zero documents and one shortcut still gives True.
            .HasChildDocuments = dr.HasChildDocuments OrElse dr.HasChildDocumentShortCuts
            .HasChildFolders = dr.HasChildFolders
            .IsInFavourites = dr.IsInFavourites
            ' FileFolderType comes from the row's TypeId column, which is a different column from
            ' the one behind FolderType.
            .FileFolderType = dr.TypeId
            .PermissionRootRecordId = dr.PermissionRootRecordId
            .PermissionRootTableId = dr.PermissionRootTableId
            .PermissionsDisconnected = dr.PermissionsDisconnected
            .PACReferenceId = dr.PACReferenceId
            .ParentFileIsLocked = dr.ParentFileIsLocked
            .AutomaticDiscardingState = dr.AutomaticDiscardingState
            .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
            .AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
            .AutomaticDiscardedDate = dr.AutomaticDiscardedDate
        End With
    End Sub

    ''' <summary>
    ''' Fills an organizational-unit folder from the same search row shape used for files, so the
    ''' column names map onto different properties here.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.OrganizationalUnitFolder, ByVal dr As PerformSearch_Wrapper)
        With ObjectData
            .Id = dr.recordid
            .ParentId = dr.parentid
            .DisplayName = dr.DisplayName
            .Created = dr.Created
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .Type = NodeType.OrganizationalUnitFolder
            .HasNotes = dr.hasNotes
            .IsInFavourites = dr.IsInFavourites
            .TasksCount = 0
            .Description = dr.summary
            ' OUId is read from the row's FileId column, because the search result carries the
            ' owning unit's id in that column.
            .OUId = dr.FileId
            .ParentType = dr.NodeType
            .Relevance = dr.score
            .HasNotes = dr.hasNotes
            .PermissionRootRecordId = dr.PermissionRootRecordId
            .PermissionRootTableId = dr.PermissionRootTableId
            .PermissionsDisconnected = dr.PermissionsDisconnected
        End With
    End Sub

    ''' <summary>
    ''' Fills an organizational unit from a row of the units-by-parent result. The parent id is the
    ''' RefOUID column.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.OrganizationalUnit, ByVal dr As OrganizationHierachy_LoadOUsByParent)
        With ObjectData
            .Id = dr.OUID
            .DisplayName = dr.Name
            .Description = dr.Description
            .ParentId = dr.RefOUID
            ' ParentType is fixed to OrganizationalUnit because the parent id comes from RefOUID,
            ' a reference to another unit.
            .ParentType = NodeType.OrganizationalUnit
            .Created = dr.Created
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .Type = NodeType.OrganizationalUnit
            .HasNotes = dr.HasNotes
            .HasChilds = dr.HasChilds
            .IsInFavourites = dr.IsInFavourites
            .TasksCount = 0
            .PermissionRootRecordId = dr.PermissionRootRecordId
            .PermissionRootTableId = dr.PermissionRootTableId
            .PermissionsDisconnected = dr.PermissionsDisconnected
            ' Sorting is copied so callers can keep the order defined by the row.
            .Sorting = dr.Sorting
        End With
    End Sub

    ''' <summary>
    ''' Fills an organizational-unit folder from the folders-by-parent result. Unlike the search
    ''' overload, the parent type and the unit id come from dedicated columns.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.OrganizationalUnitFolder, ByVal dr As OrganizationHierachy_LoadOUFoldersByParent)
        With ObjectData
            .Id = dr.FolderID
            .DisplayName = dr.Name
            .Description = dr.Description
            .ParentId = dr.RefNodeId
            .ParentType = dr.NodeType
            .Created = dr.Created
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .Type = NodeType.OrganizationalUnitFolder
            .OUId = dr.OUid
            .HasNotes = dr.HasNotes
            .HasChilds = dr.HasChilds
            .IsInFavourites = dr.IsInFavourites
            .TasksCount = 0
            .PermissionRootRecordId = dr.PermissionRootRecordId
            .PermissionRootTableId = dr.PermissionRootTableId
            .PermissionsDisconnected = dr.PermissionsDisconnected
        End With
    End Sub

    ''' <summary>
    ''' Fills a form folder. The lock flag and file status come from the row so that callers can
    ''' tell whether the parent file restricts it.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.FormFolder, ByVal dr As OrganizationHierachy_LoadFormFoldersByParent)
        With ObjectData
            .Id = dr.FormFolderID
            .DisplayName = dr.Name
            .Description = dr.Description
            .ParentType = dr.ParentType
            .ParentId = dr.ParentId
            .Created = dr.Created
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .Type = NodeType.FormFolder
            .HasNotes = dr.HasNotes
            .TasksCount = 0
            .FileStatusId = dr.FileStatus
            .FileId = dr.FileId
            .ParentFileIsLocked = dr.ParentFileIsLocked
        End With
    End Sub

    ''' <summary>
    ''' Fills a form data node. CustomData and FormName are copied as they stand from the row.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.FormData, ByVal dr As OrganizationHierachy_LoadFormDatasByParent)
        With ObjectData
            .Id = dr.FormDataId
            .DisplayName = dr.Name
            .ParentType = dr.ParentType
            .ParentId = dr.ParentId
            .Created = dr.Created
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .Type = NodeType.FormData
            .CustomData = dr.CustomData
            .FileId = dr.FileId
            .HasNotes = dr.HasNotes
            .FormName = dr.FormName
            .TasksCount = 0
        End With
    End Sub

    ''' <summary>
    ''' Fills a contact node. Type and ParentId are not set here, and ContactTypeId is taken from
    ''' the row's ContactListId column.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Contact, ByVal dr As OrganizationHierachy_LoadContactsByParent)
        With ObjectData
            .Id = dr.ContactId
            .DisplayName = dr.DisplayName
            .Created = dr.Created
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .TableId = dr.TableId
            .ContactTypeId = dr.ContactListId
            .HasNotes = dr.HasNotes
            .IsInFavourites = dr.IsInFavourites
            .Disabled = dr.Disabled
        End With
    End Sub

    ''' <summary>
    ''' Fills a saved search node, using only id, name, audit fields and the favourites flag.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.SavedSearch, ByVal dr As OrganizationHierachy_LoadSavedSearchesByParent)
        With ObjectData
            .Id = dr.SearchCriteriaId
            .DisplayName = dr.Name
            .Created = dr.Created
            ' Uses the two-argument LoadById, so no stored fallback name from the row is passed
            ' here, unlike the other overloads.
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .IsInFavourites = dr.IsInFavourites
        End With
    End Sub

    ''' <summary>
    ''' Fills a document from an offline-documents row. Besides the plain field copies, it rewrites
    ''' Summary for deleted documents and derives DocumentUsageType from FileId and the row's Type.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document, ByVal dr As OrganizationHierachy_LoadOfflineDocuments)
        With ObjectData
            .Id = dr.DocumentId
            .ParentId = dr.RefNodeId
            .ParentType = dr.NodeType
            .DisplayName = dr.Title
            .CheckedOutToId = dr.CheckOutTo
            ' CheckedOutToId keeps the raw id, and CheckedOutTo keeps the whole user object loaded
            ' for that id.
            .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
            .Extension = dr.Extension
            .Created = dr.Created
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .Type = NodeType.Document
            ' Summary prefers the row's Description and falls back to the Summary column only when
            ' Description is null or empty.
            If String.IsNullOrEmpty(dr.Description) Then
                .Summary = dr.Summary
            Else
                .Summary = dr.Description
            End If
            ' The attachment count adds direct attachments and shortcut attachments. For example,
            ' 2 plus 1 gives 3.
            .Attachments = dr.Attachments + dr.ShortCutAttachments
            .FileId = dr.FileId
            .MajorVersion = dr.MajorVersion
            .MinorVersion = dr.MinorVersion
            .Number = dr.Number
            .Published = dr.Published
            .PublishedBy = dr.PublishedBy
            .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            ' The row's numeric IsOffline flag becomes True for any non-zero value.
            .IsOffline = dr.IsOffline <> 0
            .PathToPreview = dr.PathToPreview
            .PathToThumbnail = dr.PathToThumbnail
            .ImageSize = dr.ImageSize
            .DeletedDate = dr.DeletedDate
            .Deleted = dr.Deleted
            .DeletedById = dr.DeletedBy
            .DeletedRefNodeId = dr.DeletedRefNodeId
            .DeletedRefNodeType = dr.DeletedNodeType
            .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy)
            .ReadOnlyExtension = dr.ReadOnlyExtension
            .TypeName = dr.TypeName
            .HasNotes = dr.HasNotes
            .Link = dr.Link
            .LinkType = dr.LinkType
            .DocumentTypeId = dr.DocumentTypeId
            .TasksCount = dr.TasksCount
            If .IsOffline Then
                ' An offline document takes its state from the row's FullOffline column, and an
                ' online one gets NotSet.
                .OfflineState = dr.FullOffline
            Else
                .OfflineState = OfflineState.NotSet
            End If

            ' For a deleted document, Summary is replaced with a location built from the
            ' document's path string, so the earlier description is overwritten.
            If .Deleted Then
                .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, NodeType.Document, False)

                ' In template folder types, a DeletedRefNodeId of 0 or -1 maps to a fixed label
                ' instead of a path.
                If GartaNia.Fundamentals.Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
                    If .DeletedRefNodeId = 0 Then
                        .Summary = GartaNia.Fundamentals.Label.GetLabel("@General_Global", DatabaseProvider)
                    ElseIf .DeletedRefNodeId = -1 Then
                        .Summary = GartaNia.Fundamentals.Label.GetLabel("@General_MailTemplates", DatabaseProvider)
                    Else
                        ' Two trailing segments are trimmed. For example, "A\B\C\Doc" becomes
                        ' "A\B\C" and then "A\B". When no backslash is left after position 0 on
                        ' the second check, Summary becomes empty, so "A\Doc" ends as "".
                        If .Summary.LastIndexOf("\") > 0 Then
                            .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        End If

                        If .Summary.LastIndexOf("\") > 0 Then
                            .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        Else
                            .Summary = String.Empty
                        End If
                    End If
                Else
                    ' Drops the first segment. With no backslash, IndexOf gives -1, so
                    ' Substring(0) keeps the whole string.
                    .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)

                    ' Then up to two trailing segments are cut. For example, "Root\A\B\Doc"
                    ' becomes "A\B\Doc", then "A\B", then "A". A backslash at position 0 is
                    ' ignored because the test is greater than zero.
                    If .Summary.LastIndexOf("\") > 0 Then
                        .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                    End If

                    If .Summary.LastIndexOf("\") > 0 Then
                        .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                    End If
                End If
            End If

            .FileStatusId = dr.FileStatus

            ' A FileId of -1 marks the document as a custom template, and any other value marks it
            ' as an ordinary document.
            If .FileId = -1 Then
                .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
            Else
                .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.Document
            End If

            .MailListId = dr.MailListId
            .DocumentType = dr.Type

            ' Row Type 5 under a document parent overrides the earlier choice with
            ' MergeSourceTemplate, so this check has to stay after the FileId decision.
            If dr.Type = 5 AndAlso .ParentType = NodeType.Document Then
                .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
            End If

            .StatusId = dr.Status

            ' A non-zero value from the row means the document is used as a letter merge source.
            .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource <> 0

            .OutlookItemKind = dr.OutlookItemKind
            .HasShortcut = dr.HasShortcut

            .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite

            .Locked = dr.Locked
            .ParentFileIsLocked = dr.ParentFileIsLocked
        End With
    End Sub

    ''' <summary>
    ''' Fills a document from a daily-mail row. Deleted is always False here, the location is built
    ''' as Path rather than Summary, and the daily-mail user and group recipients are loaded into
    ''' display strings.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document, ByVal dr As OrganizationHierachy_LoadDailyMail)
        With ObjectData
            .Id = dr.DocumentId
            .ParentId = dr.RefNodeId
            .ParentType = dr.NodeType
            .DisplayName = dr.Title
            .CheckedOutToId = dr.CheckOutTo
            .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
            .Extension = dr.Extension
            .Created = dr.Created
            .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .CreatedBy_Id = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastEditedBy_Id = dr.LastEditedBy
            .Type = NodeType.Document
            If String.IsNullOrEmpty(dr.Description) Then
                .Summary = dr.Summary
            Else
                .Summary = dr.Description
            End If
            .Attachments = dr.Attachments + dr.ShortCutAttachments
            .FileId = dr.FileId
            .MajorVersion = dr.MajorVersion
            .MinorVersion = dr.MinorVersion
            .Number = dr.Number
            .Published = dr.Published
            .IsOffline = dr.IsOffline <> 0
            .PathToPreview = dr.PathToPreview
            .PathToThumbnail = dr.PathToThumbnail
            .ImageSize = dr.ImageSize
            ' Rows from this result are treated as never deleted, so none of the deleted-summary
            ' rewriting is needed.
            .Deleted = False
            .ReadOnlyExtension = dr.ReadOnlyExtension
            .TypeName = dr.TypeName
            .HasNotes = dr.HasNotes
            .Link = dr.Link
            .LinkType = dr.LinkType
            .DocumentTypeId = dr.DocumentTypeId
            .TasksCount = dr.TasksCount
            If .IsOffline Then
                .OfflineState = dr.FullOffline
            Else
                .OfflineState = OfflineState.NotSet
            End If

            ' A path is built only for documents that belong to a file (FileId greater than zero).
            ' Otherwise Path keeps whatever value it had before.
            If .FileId > 0 Then
                .Path = String.Empty
                Dim Path As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PathElement) = GartaNia.Fundamentals.Model.PathElement.GetPath(DatabaseProvider, .Id, NodeType.Document)
                If Path IsNot Nothing AndAlso Path.Count > 0 Then
                    For i = 0 To Path.Count - 1
                        Dim pathItem As GartaNia.Fundamentals.Model.PathElement = Path(i)
                        ' The first path element is skipped unless it is the general archive, and
                        ' a backslash follows every element except the last. For example, [Root,
                        ' A, B] with Root not the archive gives "A\B", and [Root] alone gives "".
                        If i <> 0 OrElse pathItem.IsGeneralArchive Then
                            .Path &= pathItem.Name
                            If i <> Path.Count - 1 Then .Path &= "\"
                        End If
                    Next
                End If
            End If

            .FileStatusId = dr.FileStatus
            ' The usage type starts as Document, with no custom-template case, and only the Type 5
            ' check below can change it.
            .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.Document
            .DocumentType = dr.Type

            If dr.Type = 5 AndAlso .ParentType = NodeType.Document Then
                .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
            End If

            .StatusId = dr.Status

            .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource <> 0

            .OutlookItemKind = dr.OutlookItemKind
            .HasShortcut = dr.HasShortcut

            .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
            .Confidential = dr.Confidential
            ' IsJournalized uses the same FileId greater-than-zero test that controls path
            ' building.
            .IsJournalized = .FileId > 0

            ' Both recipient strings are reset first, so a document with no mail list parts ends
            ' with empty strings and no leftover values.
            .DailyMailUsersString = String.Empty
            .DailyMailGroupsString = String.Empty
            ' When the load returns Nothing or an empty list, both the user and group processing
            ' are skipped.
            Dim documentMailListParts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart) = Global.GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.LoadDailyMailByDocumentId(DatabaseProvider, .Id)
            If documentMailListParts IsNot Nothing AndAlso documentMailListParts.Count > 0 Then

                Dim documentMailListPartsUsersOnly As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart) = Global.GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.GetAssignedUsersParts(documentMailListParts)
                If documentMailListPartsUsersOnly IsNot Nothing AndAlso documentMailListPartsUsersOnly.Count > 0 Then
                    For Each part As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart In documentMailListPartsUsersOnly
                        ' User names are joined with "; ", and the trailing separator is removed
                        ' afterwards. For example, "Ann; Bob; " becomes "Ann; Bob".
                        .DailyMailUsersString &= String.Concat(part.DisplayName, "; ")
                    Next
                    If .DailyMailUsersString.Length > 2 Then .DailyMailUsersString = .DailyMailUsersString.Substring(0, .DailyMailUsersString.Length - 2).Trim()
                End If

                ' Only one group part is used, and its DisplayName becomes the whole group string.
                Dim documentMailListPartsGroupOnly As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart = Global.GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.GetAssignedGroupPart(documentMailListParts)
                If documentMailListPartsGroupOnly IsNot Nothing Then .DailyMailGroupsString = documentMailListPartsGroupOnly.DisplayName

            End If

            .ParentFileIsLocked = dr.ParentFileIsLocked
        End With
    End Sub

#End Region

#Region "Database Retrieve Functions"

    ''' <summary>
    ''' Runs the load-by-id procedure with the node id, its type and the current user's id. The
    ''' connection stays open until the caller closes the returned reader, because of
    ''' CommandBehavior.CloseConnection.
    ''' </summary>
    Private Function OrganizationHierachy_LoadById_DR(Id As Integer, Type As Enums.NodeType) As SqlDataReader
        Dim objConn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim objCmd As New SqlCommand("OrganizationHierachy_LoadById", objConn)

        objCmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
        objCmd.Parameters.Add("@Type", SqlDbType.Int).Value = Type
        ' The user id comes from DatabaseProvider on every call, so results depend on the
        ' signed-in user.
        objCmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId()

        objCmd.CommandType = CommandType.StoredProcedure

        objConn.Open()
        Return objCmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Same open-and-return pattern as the load-by-id reader, with only the item id and the current
    ''' user id as parameters.
    ''' </summary>
    Private Function OrganizationHierachy_LoadAgendaItemById_DR(Id As Integer) As SqlDataReader
        Dim objConn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim objCmd As New SqlCommand("OrganizationHierachy_LoadAgendaItemById", objConn)

        objCmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
        objCmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

        objCmd.CommandType = CommandType.StoredProcedure

        objConn.Open()
        Return objCmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Returns shortcut rows under a parent for a given view and sorting key. The key is sent as
    ''' NVarChar(255), so the caller owns the reader and must close it.
    ''' </summary>
    Private Function OrganizationHierachy_LoadFileShortCutsByParent_DR(parentId As Integer, parentType As Enums.NodeType, viewId As Integer, sortingKey As String) As SqlDataReader
        Dim objConn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim objCmd As New SqlCommand("OrganizationHierachy_LoadFileShortCutsByParent", objConn)

        objCmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
        objCmd.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
        objCmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId()
        objCmd.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
        objCmd.Parameters.Add("@sortingKey", SqlDbType.NVarChar, 255).Value = sortingKey

        objCmd.CommandType = CommandType.StoredProcedure
        objConn.Open()
        Return objCmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#Region "Used in AllowedToShareReport/MF"
    ''' <summary>
    ''' Collects the ids of files that are shortcutted under the parent as strings, in the order the
    ''' reader returns them. An empty result gives an empty list, never Nothing.
    ''' </summary>
    Public Function LoadShortcutedFileIDsByParent(parentId As Integer, parentType As Enums.NodeType) As List(Of String)
        Dim shortCutedIDs As List(Of String) = New List(Of String)
        Dim dr As OrganizationHierachy_LoadShortCutedFileIDsByParent = Nothing
        Try
            dr = New OrganizationHierachy_LoadShortCutedFileIDsByParent(OrganizationHierachy_LoadShortCutedFileIDsByParent_DR(parentId, parentType))
            While dr.Read()
                shortCutedIDs.Add(dr.FileID.ToString())
            End While
        Finally
            ' The wrapper is closed even when reading throws. The check guards against the case
            ' where the wrapper was never built.
            If dr IsNot Nothing Then dr.Close()
        End Try
        Return shortCutedIDs
    End Function

    ''' <summary>
    ''' Same pattern as the file loader, but it collects document ids from the shortcutted-documents
    ''' result.
    ''' </summary>
    Public Function LoadShortcutedDocumentIDsByParent(parentId As Integer, parentType As Enums.NodeType) As List(Of String)
        Dim shortCutedIDs As List(Of String) = New List(Of String)
        Dim dr As OrganizationHierachy_LoadShortCutedDocumentIDsByParent = Nothing
        Try
            dr = New OrganizationHierachy_LoadShortCutedDocumentIDsByParent(OrganizationHierachy_LoadShortCutedDocumentIDsByParent_DR(parentId, parentType))
            While dr.Read()
                shortCutedIDs.Add(dr.DocumentId.ToString())
            End While
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try
        Return shortCutedIDs
    End Function
#End Region

    ''' <summary>
    ''' Collects the file ids under a parent as strings. fileViewId and the next-node id and type
    ''' are passed to the reader function, and the wrapper is closed in Finally.
    ''' </summary>
    Public Function LoadFileIDsByParent(parentId As Integer, parentType As Enums.NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As Enums.NodeType) As List(Of String)
        Dim fileIDs As List(Of String) = New List(Of String)
        Dim dr As OrganizationHierachy_LoadFileIDsByParent = Nothing
        Try
            dr = New OrganizationHierachy_LoadFileIDsByParent(OrganizationHierachy_LoadFileIDsByParent_DR(parentId, parentType, fileViewId, nextNodeId, nextNodeType))
            While dr.Read()
                fileIDs.Add(dr.FileID.ToString())
            End While
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try
        Return fileIDs
    End Function

#End Region

#End Region

End Class
End Namespace
