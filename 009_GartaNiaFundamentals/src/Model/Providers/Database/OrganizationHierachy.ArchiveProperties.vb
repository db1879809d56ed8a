' Maps rows from archive and automatic-discarding queries onto organization hierarchy model
' objects, as private FillProperties overloads of the database OrganizationHierachy provider. Each
' overload takes a model object created by the caller and a typed row, copies columns across, and
' resolves user ids to display names through UserInformation.LoadById. It also derives some
' values: the usage type from FileId, the offline state from the offline flag, and a trimmed
' location path in Summary or Description for deleted or discarded items. Overload resolution
' picks the mapping from the row type, so the query the caller ran decides which mapping is used.
' The conditional imports choose the SqlClient namespace for .NET Core or .NET Framework builds.
#If NETCOREAPP Then
Imports Microsoft.Data.SqlClient
#Else
Imports System.Data.SqlClient
#End If
Imports GartaNia.Fundamentals.Enums
Imports System.IO
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Enums.PropertySetting_COX
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
	Partial Class OrganizationHierachy
		Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Private Methodes"
#Region "Filling Properties"
#Region "TemplateFolder"
		''' <summary>
		''' Copies a template-folder row. Unlike the document and folder overloads, the node type
		''' comes from the row rather than being fixed, and RefNodeId becomes the parent id.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.HierachyItems.Organization.TemplateFolder, ByVal dr As OrganizationHierachy.OrganizationHierachy_LoadTemplatesByTitleAndRoot)
			'Standard properties
			ObjectData.Id = dr.Id
			ObjectData.ParentId = dr.RefNodeId
			ObjectData.DisplayName = dr.Title
			ObjectData.Type = dr.NodeType
			ObjectData.Description = dr.Description
		End Sub
#End Region

#Region "Document"
		''' <summary>
		''' Maps an archived-document row. fillItemCount only decides whether ItemCount is packed
		''' into ETag at the end; everything else is always copied. Each call makes six LoadById
		''' lookups: check-out user, creator, editor, publisher, and the deleter twice.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.HierachyItems.Organization.Document, ByVal dr As OrganizationHierachy.OrganizationHierachy_LoadArchiveDocumentsByParent, ByVal fillItemCount As Boolean)
			With ObjectData
				'Standard properties
				.Id = dr.DocumentId
				.ParentId = dr.RefNodeId
				.ParentType = dr.NodeType
				.DisplayName = dr.Title
				.CheckedOutToId = dr.CheckOutTo
				.CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
				.Extension = dr.Extension

				'#UserAndGroupManagement
				.Created = dr.Created
				' The row's stored name is passed along with the id, and only DisplayName of the
				' result is kept; the id itself goes to CreatedBy_Id.
				.CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
				.CreatedBy_Id = dr.CreatedBy

				.LastEdited = dr.LastEdited
				.LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
				.LastEditedBy_Id = dr.LastEditedBy

				' Type is fixed to Document whatever the row holds; the parent's node type goes to
				' ParentType instead.
				.Type = GartaNia.Fundamentals.Enums.NodeType.Document

				' Description wins when it has text; null and empty both fall back to the row's
				' Summary. For deleted documents this value is replaced again further down.
				If String.IsNullOrEmpty(dr.Description) Then
					.Summary = dr.Summary
				Else
					.Summary = dr.Description
				End If

				.Attachments = dr.Attachments

				.FileId = dr.FileId
				.MajorVersion = dr.MajorVersion
				.MinorVersion = dr.MinorVersion
				.Number = dr.Number
				.Published = dr.Published

				'#98155
				.PublishedBy = dr.PublishedBy
				.PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName

				' The row carries the flag as a number, so any non-zero value means offline.
				.IsOffline = dr.IsOffline <> 0
				.PathToPreview = dr.PathToPreview
				.PathToThumbnail = dr.PathToThumbnail
				.ImageSize = dr.ImageSize
				.DeletedDate = dr.DeletedDate
				.Deleted = dr.Deleted

				.DeletedById = dr.DeletedBy
				.DeletedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, dr.DeletedBy_Name).DisplayName
				.DeletedRefNodeId = dr.DeletedRefNodeId
				.DeletedRefNodeType = dr.DeletedNodeType
				.DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")

				.ReadOnlyExtension = dr.ReadOnlyExtension
				.TypeName = dr.TypeName

				.HasNotes = dr.HasNotes
				.Link = dr.Link
				.LinkType = dr.LinkType
				.DocumentTypeId = dr.DocumentTypeId
				.TasksCount = dr.TasksCount
				' FullOffline is only used for offline documents; every other document gets
				' NotSet, so a FullOffline value in the row is ignored.
				If .IsOffline = True Then
					.OfflineState = dr.FullOffline
				Else
					.OfflineState = Enums.OfflineState.NotSet
				End If
				' For deleted documents Summary is rebuilt from the document's path string, split
				' on backslashes, to show its former location. This replaces the Description or
				' Summary chosen above.
				If .Deleted Then
					.Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, Enums.NodeType.Document, False, False)
					' Under template folders, DeletedRefNodeId 0 and -1 select the localized
					' global and mail template labels instead of a path.
					If Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
						If .DeletedRefNodeId = 0 Then
							.Summary = Label.GetLabel("@General_Global", DatabaseProvider)
						ElseIf .DeletedRefNodeId = -1 Then
							.Summary = Label.GetLabel("@General_MailTemplates", DatabaseProvider)
						Else
							'Remove complete path except the last folder (e.g. "Template\Email Templates\Template").
							'(As it has been deleted only one(the last) folder can be left and is necessary to get loaded.)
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
						' Outside templates the first segment is dropped first, then up to two
						' trailing segments. With no backslash, IndexOf is -1 and the whole string
						' stays. Example: "Root\A\B\Doc" becomes "A\B\Doc", then "A\B", then "A".
						.Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
						If .Summary.LastIndexOf("\") > 0 Then
							.Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
						End If
						If .Summary.LastIndexOf("\") > 0 Then
							.Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
						End If
					End If
				End If


				.FileStatusId = dr.FileStatus
				.Locked = dr.Locked
				.ParentFileIsLocked = dr.ParentFileIsLocked

				' -1 is the only FileId that yields CustomTemplate; any other value, including 0,
				' gives Document.
				If .FileId = -1 Then
					.DocumentUsageType = Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
				Else
					.DocumentUsageType = Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
				End If

				.MailListId = dr.MailListId
				.StatusId = dr.Status
				.DocumentType = CType(dr.Type, Enums.DocumentType)
				.OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
				.HasShortcut = dr.HasShortcut
				.AgendaItemId = dr.AgendaItemId

				.HasAttachment = dr.HasAttachment

				.IsInProcessSigning = dr.IsInProcessSigning
				.EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
				.CertifiedBySigning = dr.CertifiedBySigning


				' ETag carries the count as "ItemCount", then ChrW(2) as a separator, then the
				' number; 5 items give "ItemCount" + ChrW(2) + "5". When fillItemCount is False,
				' ETag is left untouched.
				If fillItemCount Then
					.ETag = String.Format("{0}{1}{2}", "ItemCount", ChrW(2), dr.ItemCount.ToString())
				End If
			End With
		End Sub

#End Region

#Region "FileFolder"
		''' <summary>
		''' Maps a folder row of the automatic-discarding archive. TasksCount and
		''' IsParentFileGeneralArchive get fixed values rather than row data.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.HierachyItems.Organization.FileFolder, ByVal dr As OrganizationHierachy.OrganizationHierachy_LoadAutomaticDiscardingArchieveFoldersByParent)
			With ObjectData
				'Standard properties
				.Id = dr.FolderID

				.DisplayName = dr.Name

				.ParentType = dr.NodeType
				.ParentId = dr.RefNodeId

				.Created = dr.Created
				.CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
				.CreatedBy_Id = dr.CreatedBy

				.LastEdited = dr.LastEdited
				.LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
				.LastEditedBy_Id = dr.LastEditedBy


				'Type as fixed node type
				.Type = GartaNia.Fundamentals.Enums.NodeType.Folder

				' Numeric flag again: non-zero means offline, and only then is FullOffline kept.
				.IsOffline = dr.IsOffline <> 0

				If .IsOffline Then
					.OfflineState = dr.FullOffline
				Else
					.OfflineState = Enums.OfflineState.NotSet
				End If

				' FolderType is taken straight from the IsImageFolder column.
				.FolderType = dr.IsImageFolder

				.HasNotes = dr.HasNotes
				.AutomaticDiscardingState = dr.AutomaticDiscardingState
				.AutomaticDiscardingConflict = dr.AutomaticDiscardingConflict
				.HasSubFiles = dr.HasSubFiles


				'Optimized folder structure only
				If .Discarded OrElse .AutomaticDiscardingConflict Then
					.Description = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, Enums.NodeType.Folder, False, False)
					.Description = .Description.Substring(.Description.IndexOf("\") + 1)
					If .Description.LastIndexOf("\") > 0 Then
						.Description = .Description.Substring(0, .Description.LastIndexOf("\"))
					End If
					If .Description.LastIndexOf("\") > 0 Then
						.Description = .Description.Substring(0, .Description.LastIndexOf("\"))
					End If
				Else
					.Description = dr.Description
				End If


				' TasksCount is always 0 for these folders, whatever the row contains.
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
				' The folder row's Locked column fills ParentFileIsLocked.
				.ParentFileIsLocked = dr.Locked
				.PACReferenceId = dr.PACReferenceId
				.IsParentFileGeneralArchive = False

				.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
				.AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
				.AutomaticDiscardedDate = dr.AutomaticDiscardedDate
			End With
		End Sub

#End Region

#Region "Document"
		''' <summary>
		''' Maps a document row of the automatic-discarding archive. Compared with the archive
		''' overload, it also fills size, version string, check-out date, status name, project and
		''' discarding fields, and it adds shortcut attachments. It makes five LoadById lookups per
		''' row.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.HierachyItems.Organization.Document, ByVal dr As OrganizationHierachy.OrganizationHierachy_LoadAutomaticDiscardingArchieveDocumentsByParent)
			With ObjectData
				'Standard properties
				.Id = dr.DocumentId
				.NearestOUName = dr.NearestOUName

				.ParentId = dr.RefNodeId
				.ParentType = dr.NodeType
				.DisplayName = dr.Title
				.CheckedOutToId = dr.CheckOutTo
				.CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
				.Extension = dr.Extension

				'#UserAndGroupManagement
				.Created = dr.Created
				.CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
				.CreatedBy_Id = dr.CreatedBy

				.LastEdited = dr.LastEdited
				.LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
				.LastEditedBy_Id = dr.LastEditedBy

				.Type = GartaNia.Fundamentals.Enums.NodeType.Document

				.AutomaticDiscardingState = dr.AutomaticDiscardingState

				' Discarded is read from the object after AutomaticDiscardingState is set.
				' Discarded documents show the trimmed path, e.g. "Root\A\B\Doc" becomes "A";
				' others take Description or Summary as in the archive overload.
				If (.Discarded) Then
					.Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, Enums.NodeType.Document, False, False)
					.Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
					If .Summary.LastIndexOf("\") > 0 Then
						.Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
					End If
					If .Summary.LastIndexOf("\") > 0 Then
						.Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
					End If
				ElseIf String.IsNullOrEmpty(dr.Description) Then
					.Summary = dr.Summary
				Else '#97592
					.Summary = dr.Description
				End If

				' The total includes shortcut attachments, e.g. 2 plus 1 gives 3.
				.Attachments = dr.Attachments + dr.ShortCutAttachments

				.FileId = dr.FileId
				.MajorVersion = dr.MajorVersion
				.MinorVersion = dr.MinorVersion
				' Built as major, dot, minor: 3 and 1 give "3.1".
				.Version = dr.MajorVersion.ToString + "." + dr.MinorVersion.ToString 'new version to work with internally (not bindable for UI yet)
				.Number = dr.Number
				.Published = dr.Published

				'#98155
				.PublishedBy = dr.PublishedBy
				.PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName

				' The row value is assigned directly, without the <> 0 conversion used in the
				' other overloads.
				.IsOffline = dr.IsOffline
				.PathToPreview = dr.PathToPreview
				.PathToThumbnail = dr.PathToThumbnail
				.ImageSize = dr.ImageSize
				.DeletedDate = dr.DeletedDate
				.Deleted = dr.Deleted
				.DeletedById = dr.DeletedBy
				.DeletedRefNodeId = dr.DeletedRefNodeId
				.DeletedRefNodeType = dr.DeletedNodeType
				.DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")
				.ReadOnlyExtension = dr.ReadOnlyExtension
				.TypeName = dr.TypeName
				.HasNotes = dr.HasNotes
				.Link = dr.Link
				.LinkType = dr.LinkType
				.DocumentTypeId = dr.DocumentTypeId

				.TasksCount = dr.TasksCount

				.FileSize = dr.FileSize

				If .IsOffline = True Then
					.OfflineState = dr.FullOffline
				Else
					.OfflineState = Enums.OfflineState.NotSet
				End If
				' Same deleted-document path logic as the archive overload. If a document is both
				' discarded and deleted, this result replaces the discarded path.
				If .Deleted Then
					.Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, Enums.NodeType.Document, False, False)
					If Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
						If .DeletedRefNodeId = 0 Then
							.Summary = Label.GetLabel("@General_Global", DatabaseProvider)
						ElseIf .DeletedRefNodeId = -1 Then
							.Summary = Label.GetLabel("@General_MailTemplates", DatabaseProvider)
						Else
							'Remove complete path except the last folder (e.g. "Template\Email Templates\Template").
							'(As it has been deleted only one(the last) folder can be left and is necessary to get loaded.)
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
						.Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
						If .Summary.LastIndexOf("\") > 0 Then
							.Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
						End If
						If .Summary.LastIndexOf("\") > 0 Then
							.Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
						End If
					End If
				End If
				.FileStatusId = dr.FileStatus

				If .FileId = -1 Then
					.DocumentUsageType = Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
				Else
					.DocumentUsageType = Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
				End If
				.MailListId = dr.MailListId

				.CheckOutDate = dr.CheckOutDate

				.DocumentType = CType(dr.Type, Enums.DocumentType)
				' A document template whose parent is a document gets MergeSourceTemplate,
				' overriding the FileId-based usage type, so this check must stay below that
				' branch.
				If (dr.Type = CInt(Enums.DocumentType.DocumentTemplate)) AndAlso (.ParentType = NodeType.Document) Then
					.DocumentUsageType = Model.HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
				End If
				.StatusId = dr.Status
				.Status = dr.StatusName '#103028
				.IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource

				' Description is also copied verbatim here, separately from Summary, which may
				' already hold the same text.
				.Description = dr.Description

				.OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)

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
				.EmailGroupName = dr.EmailGroupName

				.ShowIconInGreyTone = dr.ShowIconInGreyTone

				.ShowDocumentAsConfidential = dr.ShowConfidentialIcon
				.PACReferenceId = dr.PACReferenceiId

				.AgendaItemId = dr.AgendaItemId
				.UseAsSource = dr.UseAsSource
				.Viewed = dr.Viewed

				.LatestActiveVersion_Description = dr.LatestActiveVersion_Description

				.DocumentDirection = dr.DocumentDirection
				.Locked = dr.Locked

				' Unlike the folder overload, ParentFileIsLocked comes from its own column here,
				' next to Locked.
				.ParentFileIsLocked = dr.ParentFileIsLocked

				.LatestActiveVersion_Approved = dr.LatestActiveVersion_Approved

				.HasAttachment = dr.HasAttachment

				.IsInProcessSigning = dr.IsInProcessSigning
				.EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
				.CertifiedBySigning = dr.CertifiedBySigning

				.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
				.AutomaticDiscardingCodeName = dr.AutomaticDiscardingCodeName
				.AutomaticDiscardedDate = dr.AutomaticDiscardedDate
			End With
		End Sub

#End Region

#End Region
#End Region

	End Class
End Namespace
