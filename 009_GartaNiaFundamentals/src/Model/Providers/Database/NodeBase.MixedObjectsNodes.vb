' Builds the root level of the "mixed objects" trees used for moving and keyword attaching, and
' routes tree-path and partial tree-level requests to helpers chosen by node type. The two root
' loaders create one node list and pass it to Add... helpers in a fixed order: OU tree root,
' most-recently-used files and locations, favourite folders, then clipboard documents. Because
' each helper only appends, the order of the calls is the order of the nodes in the result. Each
' helper turns one kind of stored item into Model.Nodes objects bound to DatabaseProvider, and
' sets Parent to a NodeType value that groups them under the matching root branch.
' FilterFavouriteNodes and isTreeForLoad are standalone predicates over node lists and tree types.
Imports GartaNia.Fundamentals.Model.Favourites
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database

	Partial Public Class NodeBase
		Inherits Providers.Nodes.NodeBase

		'---------------------------------------------------------------------------------------------------------
		Private Sub FilterFavouriteNodes(ByRef nodes As GartaNiaObjectList(Of Model.Nodes.NodeBase))

			' Walks backwards so RemoveAt(i) only shifts items already visited; with three nodes,
			' removing index 2 leaves indexes 0 and 1 unchanged for the next steps.
			For i = nodes.Count - 1 To 0 Step -1
				Dim node = nodes(i)

				'If the node is a FavouriteFolder -> check, if the target table is supported. If not remove it
				If node.NodeType = NodeType.FavouriteFolder Then
					' CType throws InvalidCastException if a node reports NodeType.FavouriteFolder
					' but is not a FavouriteFolderNode.
					With CType(node, Model.Nodes.FavouriteFolderNode)
						' Only favourite folders whose TableId is File or Document survive. A
						' favourite folder on TableId.Folder, for example, is removed.
						If .TableId <> TableId.File AndAlso .TableId <> TableId.Document Then
							nodes.RemoveAt(i)
						End If
					End With
					'If we find something else than folders or files in the favourites folders -> remove it
				Else
					' Only OU, OU folder, file and file folder nodes are kept here, so
					' documentPara nodes and any other type are dropped as well.
					If node.NodeType <> NodeType.ouPara AndAlso
					  node.NodeType <> NodeType.filePara AndAlso
					  node.NodeType <> NodeType.filefYPara AndAlso
					  node.NodeType <> NodeType.oufYPara Then
						nodes.RemoveAt(i)
					End If
				End If

			Next

		End Sub

		'---------------------------------------------------------------------------------------------------------

		Private Function isTreeForLoad(ByVal treeType As TreeType) As Boolean

			' Any tree type not listed below falls through to False.
			Select Case treeType
				Case TreeType.MoveOUTarget,
					 TreeType.MoveOUFolderTarget,
					 TreeType.MoveFileTargetExceptFolders,
					 TreeType.MoveFileTargetWithFolders,
					 TreeType.MoveDocumentTarget,
					 TreeType.DocumentTypeSelect,
					 TreeType.LocateFileInBrowseTreeSelect,
					 TreeType.LocateDocumentInBrowseTreeSelect,
					 TreeType.MergeFileCategorySelect,
					 TreeType.PdfDocumentUnredactionSourceFolder,
					 TreeType.PdfDocumentUnredactionSourceFile,
					 TreeType.PdfDocumentUnredactionSourceDocument,
					 TreeType.SearchLimitation,
					 TreeType.CopyFileTargetExceptFolders,
					 TreeType.CopyFileTargetWithFolders,
					 TreeType.CopyDocumentTarget,
					 TreeType.DocumentClassSelect,
					 TreeType.DocumentTypeWithAgendaItemSelect,
					 TreeType.TextTemplateFolderSelect,
					 TreeType.AgendaTemplateFolderSelect,
					 TreeType.AgendaRepetitionContinueOnFileSelect,
					 TreeType.AgendaItemBuyerSelect,
					 TreeType.DocumentMergeSourceDocument,
					 TreeType.HandleCreationOUForegroundImageSelect,
					 TreeType.HandleCreationOUBackgroundImageSelect,
					 TreeType.AddToSendQueue,
					 TreeType.HorizonCreateOUFileTree,
					 TreeType.SendDocumentToCustomerWebPortal,
					 TreeType.AgendaRepetitionContinueOnFileWithCustomerOUSelect,
					 TreeType.SearchLimitationWithDeepSearch
						Return True

			End Select

			Return False

		End Function

		'---------------------------------------------------------------------------------------------------------

		Public Overrides Function GetTreePath(parentId As Integer, parentType As NodeType, nodeType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

			' Stays empty and is returned as is when nodeType matches no branch, so callers get an
			' empty list, never Nothing.
			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

			' Holds the same value as parentType; only the journal branch passes this copy, the
			' other branches pass parentType directly.
			Dim pNodeType As NodeType = parentType

			'---------------------------------- Journal
			If nodeType = NodeType.journalItemPara Then
				Return JournalItemNode_GetTreePath(parentId, pNodeType)

				'---------------------------------- OU
			ElseIf nodeType = NodeType.ouPara OrElse
				 nodeType = NodeType.oufYPara OrElse
				 nodeType = NodeType.filePara OrElse
				 nodeType = NodeType.filefYPara OrElse
				 nodeType = NodeType.documentPara OrElse
				 nodeType = NodeType.ouSubPara OrElse
				 nodeType = NodeType.ouSubFolderPara OrElse
				 nodeType = NodeType.fileLinkPara OrElse
				 nodeType = NodeType.documentLinkPara OrElse
				 nodeType = NodeType.FavouriteFolder Then

				' Favourite folders, links and documents all resolve their path through the OU
				' hierarchy, like OU and file nodes.
				Return OU_GetTreePath(parentId, parentType)

				'---------------------------------- Templates
			ElseIf nodeType = NodeType.templatePara OrElse
				 nodeType = NodeType.templateFolderPara OrElse
				 nodeType = NodeType.TextTemplatePara OrElse
				 nodeType = NodeType.TextTemplateFolderPara OrElse
				 nodeType = NodeType.EmailTemplatePara OrElse
				 nodeType = NodeType.EmailTemplateFolderPara OrElse
				 nodeType = NodeType.AgendaTemplateFolderPara OrElse
				 nodeType = NodeType.AgendaTemplatePara Then

				Return Template_GetTreePath(parentId, parentType)

				'---------------------------------- AgendaItem
			ElseIf nodeType = NodeType.AgendaItem OrElse
				 nodeType = NodeType.SaleAgendaItemfPara Then

				Return AgendaItemNode_GetTreePath(parentId, parentType)

			End If

			Return nodeList

		End Function
		'----------------------------------------------------------------------------
		Public Overrides Function LoadTreeLevelPart(nodeType As NodeType, emailAddress As String, treeType As TreeType, parentId As Integer, parentType As NodeType, ContactTableId As TableId, ContactRecordId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

			' Only ouPara is dispatched; every other node type yields the empty list created
			' above.
			Select Case nodeType
				Case NodeType.ouPara
					Return OUPart_LoadTreeLevelPart(emailAddress, treeType, parentId, parentType, ContactTableId, ContactRecordId)

			End Select

			Return nodeList

		End Function

		'----------------------------------------------------------------------------

		Private Sub AddMRUMixedObjectsNodes(MRUList As GartaNiaObjectList(Of MostRecentlyMoveFileDocumentFolderLocation), nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase))

			' Declared once for the whole loop, so Case Else must reset it to Nothing; otherwise
			' the node from the previous item would be added a second time.
			Dim node As Model.Nodes.NodeBase

			If MRUList Is Nothing = False Then

				For Each MRUItem In MRUList

					' Only file folder (FileF) and file (File) rows become nodes in this overload;
					' other table ids produce nothing.
					Select Case MRUItem.TableId

						Case TableId.FileF

							node = New Model.Nodes.FileFolder(DatabaseProvider)
							node.NodeType = NodeType.filefYPara
							node.Path = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, MRUItem.RecordId, NodeType.filefYPara, False, False)
							' ParentNodeType keeps the item's own parent type, but Parent is
							' replaced below with the NodeType.MRUFolder value for every added
							' node.
							node.Parent = MRUItem.ParentId
							node.ParentNodeType = MRUItem.ParentType
							With CType(node, Model.Nodes.FileFolder)
								.FolderType = MRUItem.FolderType
								.IsOffline = MRUItem.IsOffline
								.OfflineState = MRUItem.OfflineState
								.FileId = MRUItem.FileId
								.HasChildDocuments = MRUItem.HasChildDocuments
								.PermissionRootRecordId = MRUItem.PermissionRootRecordId
								.PermissionRootTableId = MRUItem.PermissionRootTableId
								.ParentFileIsLocked = MRUItem.ParentFileIsLocked
							End With

						Case TableId.File

							node = New Model.Nodes.File(DatabaseProvider)
							node.NodeType = NodeType.filePara
							node.Path = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, MRUItem.RecordId, NodeType.filePara, False, False)
							node.Parent = MRUItem.ParentId
							node.ParentNodeType = MRUItem.ParentType
							With CType(node, Model.Nodes.File)
								' Continue For leaves a general-archive file out entirely: the
								' remaining fields are not copied and the shared block that adds
								' the node is skipped.
								If .IsGeneralArchive Then Continue For
								.IsOffline = MRUItem.IsOffline
								.OfflineState = MRUItem.OfflineState
								.HasWebPage = MRUItem.HasWebPage
								.PermissionRootRecordId = MRUItem.PermissionRootRecordId
								.PermissionRootTableId = MRUItem.PermissionRootTableId
								.Status = MRUItem.StatusId
								.Locked = MRUItem.Locked
							End With

						Case Else
							node = Nothing

					End Select

					' Shared tail for every created node. Id, name and description come from the
					' MRU row, and NodeKind.MRUNode marks it as an MRU entry.
					If node Is Nothing = False Then
						node.Id = MRUItem.RecordId
						node.Parent = NodeType.MRUFolder
						node.NodeKind = NodeKind.MRUNode
						node.Name = MRUItem.DisplayName
						node.Description = MRUItem.Description
						nodeList.Add(node)
					End If
				Next
			End If

		End Sub

		'----------------------------------------------------------------------------

		Private Sub AddMRUMixedObjectsNodes(MRUList As GartaNiaObjectList(Of MostRecentlyMoveOULocation), nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase))

			Dim node As Model.Nodes.NodeBase

			If MRUList Is Nothing = False Then

				For Each MRUItem In MRUList

					' This overload covers OU, OU folder, file and file folder rows. Unlike the
					' other overload, it copies no parent information apart from the MRUFolder
					' marker set below.
					Select Case MRUItem.TableId

						Case TableId.Ou

							node = New Model.Nodes.OU(DatabaseProvider)
							node.NodeType = NodeType.ouPara
							node.Path = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, MRUItem.RecordId, NodeType.ouPara, False, False)
							With CType(node, Model.Nodes.OU)
								.PermissionRootRecordId = MRUItem.PermissionRootRecordId
								.PermissionRootTableId = MRUItem.PermissionRootTableId
							End With
							'-----------
						Case TableId.OuF
							node = New Model.Nodes.OUFolder(DatabaseProvider)
							node.NodeType = NodeType.oufYPara
							node.Path = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, MRUItem.RecordId, NodeType.oufYPara, False, False)
							With CType(node, Model.Nodes.OUFolder)
								.OUID = MRUItem.OUId
								.PermissionRootRecordId = MRUItem.PermissionRootRecordId
								.PermissionRootTableId = MRUItem.PermissionRootTableId
							End With


						Case TableId.Folder
							' none yet

						Case TableId.File
							node = New Model.Nodes.File(DatabaseProvider)
							node.NodeType = NodeType.filePara
							node.Path = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, MRUItem.RecordId, NodeType.filePara, False, False)
							With CType(node, Model.Nodes.File)
								.PermissionRootRecordId = MRUItem.PermissionRootRecordId
								.PermissionRootTableId = MRUItem.PermissionRootTableId
							End With

						Case TableId.FileF
							node = New Model.Nodes.FileFolder(DatabaseProvider)
							node.NodeType = NodeType.filefYPara
							node.Path = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, MRUItem.RecordId, NodeType.filefYPara, False, False)
							With CType(node, Model.Nodes.FileFolder)
								.PermissionRootRecordId = MRUItem.PermissionRootRecordId
								.PermissionRootTableId = MRUItem.PermissionRootTableId
							End With


						Case Else
							node = Nothing

					End Select

					If node Is Nothing = False Then
						node.Id = MRUItem.RecordId
						node.Parent = NodeType.MRUFolder
						node.NodeKind = NodeKind.MRUNode
						node.Name = MRUItem.DisplayName
						node.Description = MRUItem.Description
						nodeList.Add(node)
					End If
				Next
			End If

		End Sub

		'----------------------------------------------------------------------------
		Private Sub AddFavouriteFoldersMixedObjectsNodes(favouriteFolders As GartaNiaObjectList(Of FavouriteFolder), nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase), loadDocuments As Boolean)

			' A Nothing list adds no nodes and raises no error.
			If favouriteFolders Is Nothing = False Then

				For Each favouriteFolder In favouriteFolders

					' Both modes keep only top-level favourites (ParentId 0 or less). Folder
					' favourites are kept only when documents are loaded. Example: a File
					' favourite with ParentId 5 is skipped, and a Folder favourite with ParentId 0
					' is kept only if loadDocuments is True.
					If loadDocuments Then

						If favouriteFolder.TableId = TableId.Document OrElse
						   favouriteFolder.TableId = TableId.File OrElse
						   favouriteFolder.TableId = TableId.Folder Then
							If favouriteFolder.ParentId > 0 Then
								Continue For
							End If
						Else
							Continue For
						End If

					Else

						If favouriteFolder.TableId = TableId.Document OrElse
						   favouriteFolder.TableId = TableId.File Then
							If favouriteFolder.ParentId > 0 Then
								Continue For
							End If
						Else
							Continue For
						End If

					End If

					Dim node As Model.Nodes.NodeBase

					With favouriteFolder
						node = New Model.Nodes.FavouriteFolderNode(DatabaseProvider)
						node.Id = .FavouriteFolderId
						node.Parent = NodeType.ouFavPara
						node.ParentNodeType = NodeType.FavouriteFolder
						node.NodeType = NodeType.FavouriteFolder
						node.Name = .Name
						'the favourite folder has children, if documents are loaded and it has child documents, or if it has child folders
						node.HasChildren = (loadDocuments AndAlso .HasChildDocuments) OrElse .HasChildren

						' TableId is stored on the node because FilterFavouriteNodes decides on it
						' later.
						CType(node, Model.Nodes.FavouriteFolderNode).TableId = favouriteFolder.TableId
						CType(node, Model.Nodes.FavouriteFolderNode).HasChildDocuments = .HasChildDocuments
						nodeList.Add(node)
					End With
				Next

			End If

		End Sub

		'----------------------------------------------------------------------------
		Private Sub AddMRUFilesNodes(MRUFiles As GartaNiaObjectList(Of MostRecentlyUsedBaseItem), nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase))

			If MRUFiles Is Nothing = False Then

				' Every item is cast to MostRecentlyUsedFile further down; an item of another
				' MostRecentlyUsedBaseItem subclass makes that CType throw.
				For Each MRUFile As MostRecentlyUsedBaseItem In MRUFiles

					Dim node = Model.Nodes.File.Create(DatabaseProvider)

					With MRUFile

						node.FileId = .RecordId
						node.Parent = NodeType.fileMRUPara
						node.NodeType = NodeType.filePara
						node.Name = .DisplayName
						node.Path = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, MRUFile.RecordId, NodeType.filePara, False, False)
						node.IsOffline = MRUFile.IsOffline
						node.OfflineState = MRUFile.OfflineState

						With CType(MRUFile, MostRecentlyUsedFile)
							node.Description = .Description
							node.HasChildren = .HasChildren
							node.HasChildDocuments = .HasDocuments
							node.Locked = .Locked
							node.HasWebPage = .HasWebPage
							node.Status = .StatusId
							node.PermissionRootRecordId = .PermissionRootRecordId
							node.PermissionRootTableId = .PermissionRootTableId
							node.HasAgendaFolder = .HasAgendaFolder
							node.PACReferenceId = .PACReferenceId
							node.FileTypeId = .TypeId

							' The status icon wins only when the file has a status and that status
							' has an icon. The type icon is used only if CustomIconId is still 0.
							' Example: StatusId 3, FileStatusIconId 0, TypeId 2, FileTypeIconId 7
							' gives CustomIconId 7.
							If .StatusId > 0 And .FileStatusIconId > 0 Then node.CustomIconId = .FileStatusIconId
							If node.CustomIconId = 0 And .TypeId > 0 And .FileTypeIconId > 0 Then node.CustomIconId = .FileTypeIconId

						End With

						nodeList.Add(node)

					End With

				Next

			End If

		End Sub
		'----------------------------------------------------------------------------
		Public Overrides Function LoadMixedObjectsMoveRootLevel(MRUType As MostRecentlyUsedId, numberOfRecords As Integer, loadMRUFiles As Boolean, loadDocuments As Boolean) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

			' Nodes are appended in this order: OU tree root, MRU files (optional), MRU move
			' locations, favourite folders, clipboard documents (only with loadDocuments).
			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

			GetOUTreeRoot(nodeList)

			If loadMRUFiles Then

				'Mixed objects
				Dim MRUFilesList = MostRecentlyUsedBaseItem.LoadMostRecentlyUsedDocumentsAndFiles(DatabaseProvider, 0, numberOfRecords)
				AddMRUFilesNodes(MRUFilesList, nodeList)

			End If

			' MoveFolderLocation uses the file/document/folder location list. MoveFileLocation,
			' MoveOUFolderLocation and MoveOULocation use the OU location list. Any other MRUType
			' adds no location nodes.
			If MRUType = MostRecentlyUsedId.MoveFolderLocation Then

				Dim MRUObjectsList = MostRecentlyUsedBaseItem.LoadMostRecentlyMoveFileDocumentFolderLocation(DatabaseProvider, numberOfRecords)
				AddMRUMixedObjectsNodes(MRUObjectsList, nodeList)

			ElseIf MRUType = MostRecentlyUsedId.MoveFileLocation OrElse
			 MRUType = MostRecentlyUsedId.MoveOUFolderLocation OrElse
			 MRUType = MostRecentlyUsedId.MoveOULocation Then

				Dim MRUObjectsList = MostRecentlyUsedBaseItem.LoadMostRecentlyMoveOULocation(DatabaseProvider, numberOfRecords)
				AddMRUMixedObjectsNodes(MRUObjectsList, nodeList)

			End If

			' Favourites are loaded for the current user, and the helper then filters them by
			' table and nesting level.
			Dim favouriteFolders = FavouriteFolder.LoadByUserId(DatabaseProvider, DatabaseProvider.UserId, True)

			AddFavouriteFoldersMixedObjectsNodes(favouriteFolders, nodeList, loadDocuments)

			' Clipboard entries are documents, so they are offered only when documents are loaded.
			If loadDocuments Then
				AddClipboardMixedObjectsNodes(nodeList)
			End If

			Return nodeList

		End Function
		'----------------------------------------------------------------------------
		Private Sub AddClipboardMixedObjectsNodes(nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase))

			' Fetches only the documents stored under the clipboard node, using Provider rather
			' than DatabaseProvider.
			Dim hierarchyItems = Provider.OrganizationHierachy.LoadDocumentsByParent(NodeType.clipBoardPara, NodeType.clipBoardDocumentPara)

			If hierarchyItems Is Nothing = False Then

				For Each clipboardItem As HierarchyItem In hierarchyItems
					Dim DoubleHierarchyItemToNodeBase As Model.Nodes.NodeBase = HierarchyItem.ConvertHierarchyItemToNodeBase(Provider, clipboardItem)
					' Parent is overwritten so every converted item hangs under the clipboard
					' branch, whatever the conversion assigned.
					DoubleHierarchyItemToNodeBase.Parent = NodeType.clipBoardPara
					nodeList.Add(DoubleHierarchyItemToNodeBase)
				Next

			End If

		End Sub

		'----------------------------------------------------------------------------
		Public Overrides Function LoadMixedObjectsKeywordAttachRootLevel(numberOfRecords As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

			' Same OU root as the move tree, but here MRU documents are included and the clipboard
			' is always added.
			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			GetOUTreeRoot(nodeList)

			'Mixed objects
			Dim MRUFilesDocumentsList = MostRecentlyUsedBaseItem.LoadMostRecentlyUsedDocumentsAndFiles(DatabaseProvider, numberOfRecords, numberOfRecords)
			AddMRUFilesDocumentForKeywordAttachNodes(MRUFilesDocumentsList, nodeList)

			Dim MRUList = MostRecentlyUsedBaseItem.LoadMostRecentlyKeywordAttachFileDocument(DatabaseProvider, numberOfRecords)
			AddMRUKeywordAttachedNodes(MRUList, nodeList)

			Dim favouriteFolders = FavouriteFolder.LoadByUserId(DatabaseProvider, DatabaseProvider.UserId, False)
			' Passing False keeps only top-level Document and File favourites and ignores child
			' documents when setting HasChildren.
			AddFavouriteFoldersMixedObjectsNodes(favouriteFolders, nodeList, False)

			AddClipboardMixedObjectsNodes(nodeList)

			Return nodeList

		End Function

		'---------------------------------------------------------------------------------------------------------
		Private Sub AddMRUFilesDocumentForKeywordAttachNodes(mRUFilesDocuments As GartaNiaObjectList(Of MostRecentlyUsedBaseItem), ByRef nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase))

			If mRUFilesDocuments Is Nothing = False Then

				For Each MRUItem In mRUFilesDocuments

					Dim node As Model.Nodes.NodeBase

					' Files and documents share Parent fileMRUPara but get distinct NodeKind
					' values for the keyword-attach selection.
					If TypeOf MRUItem Is MostRecentlyUsedFile Then

						node = Model.Nodes.File.Create(DatabaseProvider)
						node.NodeType = NodeType.filePara
						node.Parent = NodeType.fileMRUPara

						node.NodeKind = NodeKind.MRUFileOnKeywordAttachSelect
						node.Description = DirectCast(MRUItem, MostRecentlyUsedFile).Description
						With CType(node, Model.Nodes.File)
							.HasWebPage = DirectCast(MRUItem, MostRecentlyUsedFile).HasWebPage
							.Status = DirectCast(MRUItem, MostRecentlyUsedFile).Status
							.FileTypeId = DirectCast(MRUItem, MostRecentlyUsedFile).TypeId
							.Locked = DirectCast(MRUItem, MostRecentlyUsedFile).Locked
							Dim mruFile = CType(MRUItem, MostRecentlyUsedFile)
							' Unlike AddMRUFilesNodes, the status icon is used whenever
							' FileStatusIconId is positive, without checking the status id.
							' Example: FileStatusIconId 4, TypeId 2, FileTypeIconId 9 gives 4.
							If mruFile.FileStatusIconId > 0 Then .CustomIconId = mruFile.FileStatusIconId
							If .CustomIconId = 0 And .FileTypeId > 0 And mruFile.FileTypeIconId > 0 Then .CustomIconId = mruFile.FileTypeIconId
						End With
					ElseIf TypeOf MRUItem Is MostRecentlyUsedDocument Then
						node = Model.Nodes.Document.Create(DatabaseProvider)
						node.NodeType = NodeType.documentPara

						node.Parent = NodeType.fileMRUPara
						node.NodeKind = NodeKind.MRUDocumentOnKeywordAttachSelect

						Dim mruDocument = TryCast(MRUItem, MostRecentlyUsedDocument)
						If mruDocument Is Nothing = False Then
							With CType(node, Model.Nodes.Document)
								.Extension = mruDocument.Extension
								.Description = mruDocument.Description
								.LastEdited_LocalTime = mruDocument.LastEdited_LocalTime
								.Type = mruDocument.DocumentType
								.Link = mruDocument.Link
								.LinkType = mruDocument.LinkType
								.AgendaItemId = mruDocument.AgendaItemId
								.UseAsSource = mruDocument.UseAsSource
								'Archiv Infos
								.HasAttachments = mruDocument.HasAttachments
								.HasAttachment = mruDocument.HasAttachment
								.MajorVersion = mruDocument.MajorVersion
								.MinorVersion = mruDocument.MinorVersion
								.Status = mruDocument.StatusId
								.Locked = mruDocument.Locked
							End With
						End If

					End If

					' Id and Name are set after the type branch so both files and documents
					' receive RecordId and DisplayName in one place.
					With MRUItem
						node.Id = .RecordId
						node.Name = .DisplayName

						nodeList.Add(node)
					End With

				Next

			End If

		End Sub

		'---------------------------------------------------------------------------------------------------------
	End Class

End Namespace
