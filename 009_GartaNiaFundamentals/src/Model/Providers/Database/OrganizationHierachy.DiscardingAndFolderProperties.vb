' Maps database result rows onto organization hierarchy items (files, file folders and documents)
' for the database-backed OrganizationHierachy provider. The first FillProperties overload picks
' the item class from the row's node type and creates the instance itself. The other two overloads
' fill a Document or FileFolder instance that the caller has already created. All of them turn
' user ids into shown names through UserInformation.LoadById. For discarded, conflicting or
' deleted items, the row's summary or description is replaced by a trimmed location path from
' PathElement.GetPathString. On request, the row's item count is packed into etag.
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports System.Data.SqlClient
Imports SigningEnums
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits Providers.OrganizationHierachy


#Region "Methods"

#Region "Classic"

#End Region

#Region "IncludeChilds"


#End Region

#Region "Helper"
        ''' <summary>
        ''' Builds a new File, FileFolder or Document according to dr.NodeType and hands it back
        ''' through the ByRef parameter, replacing whatever the caller passed in. For any other node
        ''' type no branch runs, so ObjectData stays exactly as it came in. fillItemCount decides
        ''' whether the row's ItemCount is written into etag.
        ''' </summary>
        Private Overloads Sub FillProperties(ByRef ObjectData As HierarchyItem, dr As OrganizationHierachy_LoadAutomaticDiscardingArchieveItemsByParent, ByVal fillItemCount As Boolean)
            If dr.NodeType = NodeType.File Then
                ' The instance is created with DatabaseProvider, the same provider later handed to
                ' GetPathString. The DirectCast in the With block cannot fail because the object
                ' was just created as a File.
                ObjectData = New HierachyItems.Organization.File(DatabaseProvider)

                With DirectCast(ObjectData, Organization.File)
                    .Id = dr.Id
                    .FileId = dr.FileFileID
                    .ParentId = dr.ParentId
                    .ParentType = dr.ParentType
                    ' Rows of this result are treated as real files, so IsShortCut is fixed to
                    ' False instead of being read from the row.
                    .IsShortCut = False
                    .Title = dr.Title
                    .DisplayNamePattern = dr.DisplayNamePattern
                    .Number = dr.Number
                    ' DisplayName is computed rather than copied, and it depends on Title, Number
                    ' and DisplayNamePattern, so those three must be assigned before this line.
                    .DisplayName = Organization.OUItemNameFormatter.GetFileName(.Title, .Number, .DisplayNamePattern)
                    .Created = dr.Created
                    ' The creator's shown name comes from UserInformation.LoadById, given both the
                    ' id and the name stored in the row; only DisplayName of the returned object
                    ' is kept.
                    .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                    .CreatedBy_Id = dr.CreatedBy
                    .LastEdited = dr.LastEdited
                    .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                    .LastEditedBy_Id = dr.LastEditedBy
                    .Type = NodeType.File
                    .AutomaticDiscardingState = dr.AutomaticDiscardingState
                    .AutomaticDiscardingConflict = dr.AutomaticDiscardingConflict
                    .HasSubFiles = dr.HasSubFiles
                    ' Discarded is a property of the item, not a row column, and this test runs
                    ' after the discarding fields have been copied. Discarded or conflicting files
                    ' show their location path instead of the row's Summary.
                    If .Discarded OrElse .AutomaticDiscardingConflict Then
                        .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, .Id, NodeType.File, Nothing, Nothing)
                        ' Drops everything up to and including the first backslash. If there is no
                        ' backslash, IndexOf gives -1 and Substring(0) keeps the whole string. For
                        ' example, "R\A\B\C\F" becomes "A\B\C\F".
                        .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
                        ' This line and the next each cut off the last segment while a backslash
                        ' remains after position 0, so together they remove up to two trailing
                        ' levels: "A\B\C\F" becomes "A\B\C", then "A\B". A single segment such as
                        ' "F" is left unchanged.
                        If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                    Else
                        .Summary = dr.Summary
                    End If
                    .IsOffline = dr.IsOffline
                    .TypeName = dr.TypeName
                    .HasNotes = dr.HasNotes
                    .FileTypeId = dr.FileTypeId
                    .TasksCount = dr.TasksCount
                    ' OfflineState takes the row's FullOffline value only for offline items;
                    ' online items always get NotSet, whatever the row holds.
                    If .IsOffline Then
                        .OfflineState = dr.FullOffline
                    Else
                        .OfflineState = OfflineState.NotSet
                    End If
                    .StatusId = dr.FileStatus
                    .Status = dr.StatusName
                    .Locked = dr.Locked
                    .SynchronizeSource = dr.SynchronizeSource
                    .Description = dr.Description
                    .CustomData = dr.CustomData
                    .HasShortcut = dr.HasShortcut
                    .HasWebPage = dr.HasWebPage

                    ' Code id, code name and discard date are copied unchanged; no check or
                    ' conversion happens here.
                    .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                    .AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
                    .AutomaticDiscardedDate = dr.AutomaticDiscardedDate

                    ' etag is written only on request, as the text "ItemCount", the control
                    ' character Chr(2) as separator, and the count. A count of 7 gives "ItemCount"
                    ' & Chr(2) & "7". When fillItemCount is False, etag keeps the new instance's
                    ' own value.
                    If fillItemCount = True Then .etag = String.Format("{0}{1}{2}", "ItemCount", "" & Chr(2) & "", dr.ItemCount.ToString)

                End With
            ElseIf dr.NodeType = NodeType.FileFolder Then
                ' The folder branch mirrors the file branch, with two differences: the folder name
                ' goes straight from Title into DisplayName, and the path text goes into
                ' Description, because folders get no Summary here.
                ObjectData = New GartaNia.Fundamentals.Model.HierachyItems.Organization.FileFolder(DatabaseProvider)

                With DirectCast(ObjectData, Organization.FileFolder)
                    .Id = dr.Id
                    .DisplayName = dr.Title
                    .ParentType = dr.ParentType
                    .ParentId = dr.ParentId
                    .Created = dr.Created
                    .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                    .CreatedBy_Id = dr.CreatedBy
                    .LastEdited = dr.LastEdited
                    .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                    .LastEditedBy_Id = dr.LastEditedBy
                    .Type = NodeType.FileFolder
                    .IsOffline = dr.IsOffline
                    If .IsOffline Then
                        .OfflineState = dr.FullOffline
                    Else
                        .OfflineState = OfflineState.NotSet
                    End If
                    .FolderType = dr.IsImageFolder
                    .HasNotes = dr.HasNotes
                    .AutomaticDiscardingState = dr.AutomaticDiscardingState
                    .AutomaticDiscardingConflict = dr.AutomaticDiscardingConflict
                    .HasSubFiles = dr.HasSubFiles
                    ' Same three-step path trim as for files, but applied to Description.
                    ' Discarded or conflicting folders show their trimmed location; all others
                    ' keep the row's Description.
                    If .Discarded OrElse .AutomaticDiscardingConflict Then
                        .Description = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, .Id, NodeType.FileFolder, Nothing, Nothing)
                        .Description = .Description.Substring(.Description.IndexOf("\") + 1)
                        If .Description.LastIndexOf("\") > 0 Then .Description = .Description.Substring(0, .Description.LastIndexOf("\"))
                        If .Description.LastIndexOf("\") > 0 Then .Description = .Description.Substring(0, .Description.LastIndexOf("\"))
                    Else
                        .Description = dr.Description
                    End If
                    ' Folder task counts are not read from this row; they are always 0.
                    .TasksCount = 0
                    .FileId = dr.FileId
                    .HasChildDocuments = dr.HasDocumentsOrDocumentShortCuts
                    .FileFileId = dr.FileFileId
                    .FileTitle = dr.FileTitle
                    .FileNumber = dr.FileNumber
                    .FileStatusId = dr.FileStatus
                    .FileFolderType = dr.Type
                    .PermissionRootRecordId = dr.PermissionRootRecordId
                    .PermissionRootTableId = dr.PermissionRootTableId
                    .PermissionsDisconnected = dr.PermissionsDisconnected
                    ' In this overload ParentFileIsLocked comes from the row's Locked column,
                    ' whereas the LoadFileFoldersByParent overload reads a ParentFileIsLocked
                    ' column.
                    .ParentFileIsLocked = dr.Locked
                    .PACReferenceId = dr.PACReferenceId
                    ' Always False for rows of this result; it is not read from the row.
                    .IsParentFileGeneralArchive = False

                    .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                    .AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
                    .AutomaticDiscardedDate = dr.AutomaticDiscardedDate

                    If fillItemCount = True Then .etag = String.Format("{0}{1}{2}", "ItemCount", "" & Chr(2) & "", dr.ItemCount.ToString)

                End With
            ElseIf dr.NodeType = NodeType.Document Then
                ObjectData = New HierachyItems.Organization.Document(DatabaseProvider)

                With DirectCast(ObjectData, Organization.Document)
                    .Id = dr.Id
                    .NearestOUName = dr.NearestOUName
                    .ParentId = dr.ParentId
                    .ParentType = dr.ParentType
                    .DisplayName = dr.Title
                    .CheckedOutToId = dr.CheckOutTo
                    ' CheckedOutTo keeps the whole user object returned for the checkout id,
                    ' unlike the *_Name fields, which keep only DisplayName.
                    .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
                    .Extension = dr.Extension
                    .Created = dr.Created
                    .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                    .CreatedBy_Id = dr.CreatedBy
                    .LastEdited = dr.LastEdited
                    .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                    .LastEditedBy_Id = dr.LastEditedBy
                    .Type = NodeType.Document
                    .AutomaticDiscardingState = dr.AutomaticDiscardingState
                    ' Documents test only Discarded; AutomaticDiscardingConflict is not read for
                    ' them. Documents that are not discarded prefer their Description and fall
                    ' back to the row's Summary only when Description is Nothing or empty.
                    If .Discarded Then
                        .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, .Id, NodeType.Document, Nothing, Nothing)
                        .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
                        If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                    Else
                        If String.IsNullOrEmpty(dr.Description) Then
                            .Summary = dr.Summary
                        Else
                            .Summary = dr.Description
                        End If
                    End If
                    ' Counts both direct and shortcut attachments; for example, 2 and 1 give 3.
                    .Attachments = dr.Attachments + dr.ShortCutAttachments
                    .FileId = dr.FileId
                    .MajorVersion = dr.MajorVersion
                    .MinorVersion = dr.MinorVersion
                    ' The version text joins the two numbers with a dot, so major 3 and minor 12
                    ' give "3.12".
                    .Version = String.Concat(dr.MajorVersion.ToString(), ".", dr.MinorVersion.ToString())
                    .Number = dr.Number
                    .Published = dr.Published
                    .PublishedBy = dr.PublishedBy
                    .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                    .IsOffline = dr.IsOffline
                    .PathToPreview = dr.PathToPreview
                    .PathToThumbnail = dr.PathToThumbnail
                    .ImageSize = dr.ImageSize
                    .DeletedDate = dr.DeletedDate
                    .Deleted = dr.Deleted
                    .DeletedById = dr.DeletedBy
                    .DeletedRefNodeId = dr.DeletedRefNodeId
                    .DeletedRefNodeType = dr.DeletedNodeType
                    ' DeletedBy is resolved with an empty string as the name argument, and it is
                    ' set for every row, deleted or not.
                    .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, "")
                    .ReadOnlyExtension = dr.ReadOnlyExtension
                    .TypeName = dr.TypeName
                    .HasNotes = dr.HasNotes
                    .Link = dr.Link
                    .LinkType = dr.LinkType
                    .DocumentTypeId = dr.DocumentTypeId
                    .TasksCount = dr.TasksCount
                    .FileSize = dr.FileSize
                    If .IsOffline Then
                        .OfflineState = dr.FullOffline
                    Else
                        .OfflineState = OfflineState.NotSet
                    End If
                    ' For deleted documents the Summary chosen above is overwritten, so the
                    ' Deleted branch takes precedence over the discarded one. The path is fetched
                    ' again and trimmed by rules that depend on where the document was deleted
                    ' from.
                    If .Deleted Then
                        .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, .Id, NodeType.Document, Nothing, Nothing)
                        ' When the deletion reference is a template folder type, ids 0 and -1 map
                        ' to fixed label texts from Label.GetLabel. Other ids keep the path minus
                        ' its last two segments, without dropping the first one.
                        If GartaNia.Fundamentals.Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
                            If .DeletedRefNodeId = 0 Then
                                .Summary = Label.GetLabel("@General_Global", DatabaseProvider)
                            ElseIf .DeletedRefNodeId = -1 Then
                                .Summary = Label.GetLabel("@General_MailTemplates", DatabaseProvider)
                            Else
                                ' Trace: "R\T\X\D" becomes "R\T\X", then "R\T". For "R\D", the
                                ' first cut leaves "R"; the second finds no backslash, so Summary
                                ' becomes empty instead of keeping "R".
                                If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                                If .Summary.LastIndexOf("\") > 0 Then
                                    .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                                Else
                                    .Summary = String.Empty
                                End If
                            End If
                        Else
                            ' Deletions outside template folders use the same three-step trim as
                            ' discarded items: the first segment is dropped, then up to two
                            ' trailing levels.
                            .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
                            If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                            If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        End If
                    End If

                    .FileStatusId = dr.FileStatus

                    ' A FileId of -1 marks custom templates; any other FileId, including 0, gives
                    ' Document usage.
                    If .FileId = -1 Then .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate Else .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
                    .MailListId = dr.MailListId
                    .CheckOutDate = dr.CheckOutDate
                    .DocumentType = dr.Type

                    ' Runs after the FileId rule so that it can override it. A row of document
                    ' type Document whose parent is itself a Document becomes MergeSourceTemplate,
                    ' even when FileId was -1.
                    If dr.Type = CType(GartaNia.Fundamentals.Enums.DocumentType.Document, Integer) AndAlso .ParentType = NodeType.Document Then
                        .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
                    End If

                    .StatusId = dr.Status
                    .Status = dr.StatusName
                    .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
                    ' Description is assigned after Summary was chosen, so Summary may already
                    ' hold the same text when it was not replaced by a path.
                    .Description = dr.Description
                    .OutlookItemKind = dr.OutlookItemKind

                    .CustomData = dr.CustomData
                    .HasShortcut = dr.HasShortcut
                    .PathToSlideShow = dr.PathToSlideShow
                    .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                    .PermissionRootRecordId = dr.PermissionRootRecordId
                    .PermissionRootTableId = dr.PermissionRootTableId
                    .PermissionsDisconnected = dr.PermissionsDisconnected
                    .TemplateVersion = dr.TemplateVersion
                    .DocumentIsBeingEditedNow = dr.DocumentIsBeingEditedNow
                    .Discussed = dr.Discussed
                    .Length = dr.Length
                    .IdentityValue = dr.IdentityValue
                    .IdentityType = dr.IdentityType
                    .DocumentProjectNumber = dr.DocumentProjectNumber
                    .DocumentProjectTitle = dr.DocumentProjectTitle
                    .ArchivingAction = dr.ArchivingAction
                    .LetterMailingListId = dr.LetterMailingListId
                    .PublicAccess = dr.PublicAccess
                    .ShowIconInGreyTone = dr.ShowIconInGreyTone
                    .ShowDocumentAsConfidential = dr.ShowConfidentialIcon
                    .PACReferenceId = dr.PACReferenceId
                    .AgendaItemId = dr.AgendaItemId
                    .UseAsSource = dr.UseAsSource
                    .Viewed = dr.Viewed
                    .LatestActiveVersion_Description = dr.LatestActiveVersion_Description
                    .DocumentDirection = dr.DocumentDirection
                    .Locked = dr.Locked
                    .ParentFileIsLocked = dr.ParentFileIsLocked
                    .LatestActiveVersion_Approved = dr.LatestActiveVersion_Approved
                    .HasAttachment = dr.HasAttachment
                    .IsInProcessSigning = dr.IsInProcessSigning
                    .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                    .CertifiedBySigning = dr.CertifiedBySigning

                    .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                    .AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
                    .AutomaticDiscardedDate = dr.AutomaticDiscardedDate

                    ' Same etag format and condition as in the file and folder branches.
                    If fillItemCount = True Then .etag = String.Format("{0}{1}{2}", "ItemCount", "" & Chr(2) & "", dr.ItemCount.ToString)

                End With
            End If

        End Sub

        ''' <summary>
        ''' Fills a Document that the caller has already created. ObjectData is a reference passed
        ''' ByVal, so the caller's instance is changed in place, and it must not be Nothing, or the
        ''' first member assignment throws.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As HierachyItems.Organization.Document, dr As OrganizationHierachy_LoadTemplateArchiveDocumentsByParent)
            With ObjectData
                ' Identity and parent come from the DocumentId, RefNodeId and NodeType columns of
                ' the template archive row, not from Id, ParentId and ParentType as in the first
                ' overload.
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
                ' Same Description-over-Summary preference as the first overload, but with no
                ' discarded check; only the deletion handling below can replace this value.
                If String.IsNullOrEmpty(dr.Description) Then .Summary = dr.Summary Else .Summary = dr.Description
                ' Only direct attachments are counted here; shortcut attachments are not added,
                ' unlike in the first overload.
                .Attachments = dr.Attachments
                .FileId = dr.FileId
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                ' The row's IsOffline is converted with CBool before it is stored, so the
                ' OfflineState test below reads a Boolean.
                .IsOffline = CBool(dr.IsOffline)
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .ImageSize = dr.ImageSize
                .DeletedDate = dr.DeletedDate
                .Deleted = dr.Deleted
                .DeletedById = dr.DeletedBy
                .DeletedRefNodeId = dr.DeletedRefNodeId
                .DeletedRefNodeType = CType(dr.DeletedNodeType, NodeType)
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, "")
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
                If .Deleted Then
                    ' Here the last two arguments to GetPathString are False, False, while the
                    ' first overload passes Nothing for both.
                    .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, .Id, NodeType.Document, False, False)
                    ' Template folder deletions map a fixed set of reference ids to label texts:
                    ' 0, -1, -2, -4, -5, -6 and -10 through -16. Any id not listed, such as -3 or
                    ' a positive id, falls through to the two-level path cut.
                    If Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
                        If .DeletedRefNodeId = 0 Then
                            .Summary = Fundamentals.Label.GetLabel("@General_Global", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -1 Then
                            .Summary = Fundamentals.Label.GetLabel("@General_MailTemplates", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -4 Then
                            .Summary = Fundamentals.Label.GetLabel("@Templates_BlankTemplates", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -5 Then
                            .Summary = Fundamentals.Label.GetLabel("@General_MeetingRequests", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -6 Then
                            .Summary = Fundamentals.Label.GetLabel("@Templates_OutlookTasks", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -2 Then
                            .Summary = Fundamentals.Label.GetLabel("@General_ReportTemplates", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -10 Then
                            .Summary = Fundamentals.Label.GetLabel("@Agenda_Group_Agenda", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -11 Then
                            .Summary = Fundamentals.Label.GetLabel("@Agenda_AgendaItem", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -12 Then
                            .Summary = Fundamentals.Label.GetLabel("@Agenda_DecisionFormat", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -14 Then
                            .Summary = Fundamentals.Label.GetLabel("@Agenda_DecisionInput", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -13 Then
                            .Summary = Fundamentals.Label.GetLabel("@Agenda_Outbox", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -15 Then
                            .Summary = Fundamentals.Label.GetLabel("@PL_PhraseLibrary", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -16 Then
                            .Summary = Fundamentals.Label.GetLabel("@Agenda_ItemInput", DatabaseProvider)
                        Else
                            ' Same cut as in the first overload: "R\T\X\D" gives "R\T", while
                            ' "R\D" ends as an empty string.
                            If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                            If .Summary.LastIndexOf("\") > 0 Then
                                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                            Else
                                .Summary = String.Empty
                            End If
                        End If
                    Else
                        ' Deletions outside template folders drop the first path segment and then
                        ' up to two trailing levels, as for discarded items.
                        .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
                        If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                    End If
                End If

                .FileStatusId = dr.FileStatus

                ' Only the FileId rule applies here; this overload has no MergeSourceTemplate
                ' override.
                If .FileId = -1 Then .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate Else .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
                .MailListId = dr.MailListId
                .ParentFileIsLocked = dr.ParentFileIsLocked
            End With
        End Sub

        ''' <summary>
        ''' Fills a caller-created FileFolder from a LoadFileFoldersByParent row. parentType
        ''' describes the node under which the listing is made, while the folder's own ParentType
        ''' comes from dr.NodeType.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As HierachyItems.Organization.FileFolder, dr As OrganizationHierachy_LoadFileFoldersByParent, parentType As NodeType)
            With ObjectData
                .Id = dr.FolderID
                .DisplayName = dr.Name
                .ParentType = dr.NodeType
                .ParentId = dr.RefNodeId
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.FileFolder
                ' Converted with CBool so that the OfflineState choice below reads a Boolean.
                ' Online folders always get NotSet.
                .IsOffline = CBool(dr.IsOffline)
                If .IsOffline Then
                    .OfflineState = dr.FullOffline
                Else
                    .OfflineState = OfflineState.NotSet
                End If
                .FolderType = dr.IsImageFolder
                .HasNotes = dr.HasNotes
                ' IsInFavourites, HasChilds and HasChildFolders are filled only by this overload;
                ' the discarding overload's folder branch leaves them untouched.
                .IsInFavourites = dr.IsInFavourites
                ' Description is always the row's value here; this overload does no discarded or
                ' conflict substitution.
                .Description = dr.Description
                .TasksCount = 0
                .FileId = dr.FileId
                .HasChildDocuments = dr.HasDocumentsOrDocumentShortCuts
                .HasChilds = dr.HasChilds
                .FileFileId = dr.FileFileId
                .FileTitle = dr.FileTitle
                .FileNumber = dr.FileNumber
                .FileStatusId = dr.FileStatus
                .FileFolderType = dr.Type
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .PACReferenceId = dr.PACReferenceId
                .IsParentFileGeneralArchive = False
                .HasChildFolders = dr.HasChildFolders
                ' Only folders listed under MyDesk get a Summary, built by GetPathString with
                ' Me.Provider and True, True and not trimmed. For any other parentType, Summary is
                ' left as it was.
                If parentType = NodeType.MyDesk Then .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.Provider, .Id, .Type, True, True)
                ' Set last; here AutomaticDiscardingState does not influence any summary or
                ' description choice.
                .AutomaticDiscardingState = dr.AutomaticDiscardingState
            End With
        End Sub

#End Region

#End Region

    End Class
End Namespace
