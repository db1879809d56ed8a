' Decides whether documents, file folders, files, file shortcuts and favourite folders may be
' moved, returning either a Boolean or an enum whose Label attributes carry the message key for
' each refusal. Single-item checks run ordered guards and return the first failing reason, and the
' list versions call them per item and stop at the first non-Yes result. Permission checks go
' through P.HasPermission with the caller's Provider and disablePermissionCache flag passed along
' unchanged. Ancestor and tree path checks load paths through the provider, so they reflect the
' stored hierarchy. Per-item results are converted to their plural enums by numeric value, which
' ties the member order of paired enums together.
Imports GartaNia.Functions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.RegardingConstants
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Favourites
Imports GartaNia.Fundamentals.Model.Interfaces
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Global.GartaNia.Web

    Partial Public Class MoveHelper
        ''' <summary>
        ''' Yes is 0 and each later member takes the next number in declaration order, so
        ''' CanMoveDocumentToMultipleMove depends on this enum and CanMoveDocumentsResult keeping
        ''' the same members in the same order; the Label on each refusal is the resource key for
        ''' its message.
        ''' </summary>
        Public Enum CanMoveDocumentResult
            Yes = 0
            <Label("@DNWE_DocumentCannotBeMoved")> No
            <Label("@DNWE_NoPermisssionsToMoveDocument")> NoPermissionToMove
            <Label("@DNWE_DocumentEncrypted")> IsEncrypted
            <Label("@DNWE_CannotMoveLMLDocument")> IsLetterMergeSource
            <Label("@DNWE_NoPermissionsToCreateDocuments")> NoPermissionToCreateDocumentInTarget
            <Label("@DNWE_NoPermissionsToCreateDraftDocuments")> NoPermissionToCreateDraftInTarget
            <Label("@DNWE_NoPermissionsToPublishDocuments")> NoPermissionToPublishInTarget
            <Label("@Document_DocumentHasBeenDeleted")> Deleted
            <Label("@General_DocumentAlreadyExists")> TitleAlreadyExists
            <Label("@DNWE_CannotMoveDocumentDueToFileStatus")> FileStatusReadOnly
            <Label("@DNWE_CannotCreateDocsDueToFileStatus")> TargetFileStatusNoNewDocuments
            <Label("@DNWE_LocationEncrypted")> TargetIsEncrypted
            <Label("@DNWE_NoPermissionManageShortcuts")> NoPermissionToManageShortcuts
            <Label("@DNWE_NoPermissionManageShorcutsInLocation")> NoPermissionToManageShortcutsInTarget
        End Enum


        ''' <summary>
        ''' Mirrors CanMoveDocumentResult member for member so a numeric cast keeps the meaning;
        ''' only some labels differ, giving plural wording for the same reason, e.g. No is 1 in
        ''' both.
        ''' </summary>
        Public Enum CanMoveDocumentsResult
            Yes = 0
            <Label("@DNWE_DocumentsCannotBeMoved")> No
            <Label("@DNWE_NoPermissionsMoveDocuments")> NoPermissionToMove
            <Label("@DNWE_DocumentsEncrypted")> IsEncrypted
            <Label("@DNWE_CannotBeMovedContainLML")> IsLetterMergeSource
            <Label("@DNWE_NoPermissionsToCreateDocuments")> NoPermissionToCreateDocumentInTarget
            <Label("@DNWE_NoPermissionsToCreateDraftDocuments")> NoPermissionToCreateDraftInTarget
            <Label("@DNWE_NoPermissionsToPublishDocuments")> NoPermissionToPublishInTarget
            <Label("@Document_DocumentHasBeenDeleted")> Deleted
            <Label("@General_DocumentAlreadyExists")> TitleAlreadyExists
            <Label("@DNWE_CannotMoveDocumentDueToFileStatus")> FileStatusReadOnly
            <Label("@DNWE_CannotCreateDocsDueToFileStatus")> TargetFileStatusNoNewDocuments
            <Label("@DNWE_LocationEncrypted")> TargetIsEncrypted
            <Label("@DNWE_NoPermissionManageShortcuts")> NoPermissionToManageShortcuts
            <Label("@DNWE_NoPermissionManageShorcutsInLocation")> NoPermissionToManageShortcutsInTarget
        End Enum


        ''' <summary>
        ''' Members 0 to 7 line up with CanMoveFileFoldersResult, but the last four (8 to 11) have
        ''' no counterpart at the same number and are translated explicitly by
        ''' CanMoveFileFolderToMultipleMove.
        ''' </summary>
        Public Enum CanMoveFileFolderResult
            Yes = 0
            <Label("@DNWE_FolderCannotBeMoved")> No
            <Label("@DNWE_NoPermissionsMoveFolder")> NoPermissionToMove
            <Label("@DNWE_NoPermissionsCreateFolders")> NoPermissionToCreateFileFolderInTarget
            <Label("@DNWE_DirectoryAlreadyExists")> TitleAlreadyExists
            <Label("@DNWE_FoldersCannotBeCreatedDueToFileStatus")> TargetFileStatusNoNewFolders
            <Label("@DNWE_SelectedSourceFolder")> TargetIsInsideSourceFileFolder
            <Label("@Agenda_FolderAlreadyExists")> NameAlreadyExists
            <Label("@DNWE_FolderCantBeMoved")> CannotMoveToImageVideEmailFolder
            <Label("@DNWE_IncorrectTargetLocation")> IncorrectTargetLocation
            <Label("@DNWE_TargetCaseIsLocked")> TargetLocationCaseLocked
            <Label("@general_unablemoveitem")> SourceIsAncestor
        End Enum

        ''' <summary>
        ''' SourceIsAncestor is 8 here but 11 in CanMoveFileFolderResult, so it must be converted by
        ''' name rather than by value.
        ''' </summary>
        Public Enum CanMoveFileFoldersResult
            Yes = 0
            <Label("@DNWE_FoldersCannotBeMoved")> No
            <Label("@DNWE_NoPermissionsMoveFolder")> NoPermissionToMove
            <Label("@DNWE_NoPermissionsCreateFolders")> NoPermissionToCreateFileFolderInTarget
            <Label("@DNWE_DirectoryAlreadyExists")> TitleAlreadyExists
            <Label("@DNWE_FoldersCannotBeCreatedDueToFileStatus")> TargetFileStatusNoNewFolders
            <Label("@DNWE_SelectedSourceFolder")> TargetIsInsideSourceFileFolder
            <Label("@Agenda_FolderAlreadyExists")> NameAlreadyExists
            <Label("@general_unablemoveitem")> SourceIsAncestor
        End Enum

        ''' <summary>
        ''' Shared by the file and file shortcut checks; values such as CannotMoveToPACItem and
        ''' DestinationIsSource come from CanMoveSourceToDestination, which both paths call.
        ''' </summary>
        Public Enum CanMoveFileResult
            Yes = 0
            <Label("@DNWE_CasesCanNotBeMoved")> No
            <Label("@DNWE_NoPermissionsMoveFile")> NoPermissionToMove
            <Label("@DNWE_NoPermissionsCreateFiles")> NoPermissionToCreateFileInTarget
            <Label("@DNWE_DirectoryAlreadyExists")> TitleAlreadyExists
            <Label("@DNWE_FileCannotBeCreatedDueToFileStatus")> TargetFileStatusNoNewFiles
            <Label("@general_sourceandtargetdestinationsame")> TargetIsInsideSourceFile
            <Label("@general_thefilealreadyexists")> NameAlreadyExists
            <Label("@General_ParentFileLocked")> ParentFileIsLocked
            <Label("@General_CannotMoveCaseToGA")> CannotMoveFileToGeneralArchive
            <Label("@DNWE_SelectedSourceFolder")> DestinationIsSource
            <Label("@DNWE_NoPermissionManageShortcuts")> NoPermissionToManageShortcuts
            <Label("@DNWE_NoPermissionManageShorcutsInLocation")> NoPermissionToManageShortcutsInTarget
            <Label("@DNWE_CaseCantBeMovedToPublic")> CannotMoveToPACItem
            <Label("@DNWE_CaseCantBeMovedToAgenda")> CannotMoveToAgendaFolder
            <Label("@DNWE_TargetCaseIsLocked")> CannotMoveToLockedFile
            <Label("@DNWE_CurrentLocationPublicAccess")> CannotMoveFromPACFile
            <Label("@general_unablemoveitem")> SourceIsAncestor
        End Enum


        ''' <summary>
        ''' Checks run in a fixed order and the first failing one decides the result, so a deleted
        ''' document reports Deleted even if it is also a letter merge source. Shortcuts need
        ''' ManageShortcutsToCasesFromRootFolder on their parent and then pass without the move
        ''' permission or lock check; ordinary documents need MoveDocumentV2 on themselves and an
        ''' unlocked parent file. No target is consulted here.
        ''' </summary>
        Public Shared Function CanMoveDocument(document As Fundamentals.Model.Document, provider As Provider, disablePermissionCache As Boolean) As CanMoveDocumentResult
            If document.Deleted Then
                Return CanMoveDocumentResult.Deleted
            End If

            If document.IsLetterMergeSource OrElse document.IsLetterMergeSourceShortcut Then
                Return CanMoveDocumentResult.IsLetterMergeSource
            End If

            ' The parent is loaded from the provider using ParentId and the table id derived from
            ' ParentType, so the permission is judged on the stored parent object rather than on
            ' the document.
            If document.IsShortcut AndAlso Not P.HasPermission(GartaNiaObject.LoadGartaniaObjectById(provider, document.ParentId, Fundamentals.Enums.Convert.NodeTypeToTableId(document.ParentType, True)),
                    PermissionConstants.PermissionNumbers.ManageShortcutsToCasesFromRootFolder, provider, disablePermissionCache) Then

                Return CanMoveDocumentResult.NoPermissionToManageShortcuts
            End If

            ' shortcut document can be moved without further permission checks
            If document.IsShortcut Then Return CanMoveDocumentResult.Yes

            ' In bulk Move we can see the result after this point. But if the first Function is going to fail then there is No need to run the other ones.
            If Not P.HasPermission(document, PermissionConstants.PermissionNumbers.MoveDocumentV2, provider:=provider, disablePermissionCache) Then
                Return CanMoveDocumentResult.NoPermissionToMove
            End If

            ' A locked parent file is reported as FileStatusReadOnly only after the permission
            ' check, so a user lacking move permission sees NoPermissionToMove instead.
            If document.ParentFileIsLocked Then
                Return CanMoveDocumentResult.FileStatusReadOnly
            End If

            Return CanMoveDocumentResult.Yes
        End Function

        ''' <summary>
        ''' Returns the first non-Yes result from the target-aware CanMoveDocument overload, so
        ''' later documents are not checked; an empty list yields Yes, while a Nothing list throws
        ''' in For Each.
        ''' </summary>
        Public Shared Function CanMoveDocumentList(documentList As GartaNiaObjectList(Of Fundamentals.Model.Document),
                                                   target As NodeBase, provider As Provider, disablePermissionCache As Boolean) As CanMoveDocumentResult
            For Each document In documentList
                Dim canMove = CanMoveDocument(document, target, provider, disablePermissionCache)
                If canMove <> CanMoveDocumentResult.Yes Then Return canMove
            Next
            Return CanMoveDocumentResult.Yes
        End Function

        ''' <summary>
        ''' A Nothing list returns True, as does an empty list; any Nothing entry, a document with
        ''' FileId 0, or one without SupportMerge makes the whole result False at once.
        ''' </summary>
        Public Shared Function AllDocumentsSupportMerge(documentList As GartaNiaObjectList(Of Fundamentals.Model.Document)) As Boolean
            If documentList Is Nothing = False Then
                For Each document In documentList
                    If document Is Nothing Then Return False
                    If document.FileId = 0 Then Return False
                    If document.SupportMerge = False Then Return False
                Next
            End If
            Return True
        End Function


        ''' <summary>
        ''' Shortcuts, documents without merge support, checked-out documents (CheckOutToId not 0)
        ''' and documents already in the target's file get only NotDefined. Otherwise all three
        ''' actions start in the list and each one the target's permissions rule out is removed.
        ''' Example: a latest version with MinorVersion 3, and a target granting
        ''' EditDocumentProperties but not AddDocumentSupplements, loses NewMinorVersion and
        ''' NotDefined, leaving only NewVersion. With MinorVersion 0 and neither permission, the
        ''' returned array is empty.
        ''' </summary>
        Public Shared Function GetPossibleMergeActions(document As Fundamentals.Model.Document, target As NodeBase, provider As Provider, disablePermissionCache As Boolean) As ActionType()
            '--- No Merge possible
            If document.IsShortcut OrElse document.SupportMerge = False OrElse document.CheckOutToId <> 0 OrElse document.FileId = target.GetFileId Then Return New ActionType() {ActionType.NotDefined}

            ' List.Remove drops the first match and does nothing if the value is already gone, so
            ' the removals below can overlap safely.
            Dim values As New List(Of ActionType)(New ActionType() {ActionType.NewMinorVersion, ActionType.NewVersion, ActionType.NotDefined})
            If Not P.HasPermission(target, PermissionConstants.PermissionNumbers.AddDocumentSupplements, provider, disablePermissionCache) Then values.Remove(ActionType.NewMinorVersion)
            If Not P.HasPermission(target, PermissionConstants.PermissionNumbers.EditDocumentProperties, provider, disablePermissionCache) Then values.Remove(ActionType.NewVersion)
            ' NotDefined survives only when the target grants the permission matching the latest
            ' version: AddDocumentSupplements when MinorVersion is above 0, EditDocumentProperties
            ' when it is 0. The permissions are queried again here rather than reused from the two
            ' lines above.
            If ((document.LatestVersion.MinorVersion > 0) AndAlso (Not P.HasPermission(target, PermissionConstants.PermissionNumbers.AddDocumentSupplements, provider, disablePermissionCache))) OrElse ((document.LatestVersion.MinorVersion = 0) AndAlso (Not P.HasPermission(target, PermissionConstants.PermissionNumbers.EditDocumentProperties, provider, disablePermissionCache))) Then values.Remove(ActionType.NotDefined)
            Return values.ToArray
        End Function


        ''' <summary>
        ''' Returns the single-folder CanMoveFileFolderResult, not the plural enum; the first
        ''' non-Yes result from CanMoveFileFolder wins, and an empty list gives Yes.
        ''' </summary>
        Public Shared Function CanMoveFileFolders(fileFolderList As GartaNiaObjectList(Of Fundamentals.Model.Nodes.FileFolder),
                                                  target As NodeBase, provider As Provider, disablePermissionCache As Boolean) As CanMoveFileFolderResult
            For Each fileFolder In fileFolderList
                Dim canMove = CanMoveFileFolder(fileFolder, target, provider, disablePermissionCache)
                If canMove <> CanMoveFileFolderResult.Yes Then Return canMove
            Next
            Return CanMoveFileFolderResult.Yes
        End Function

        Public Shared Function CanMoveDocumentToMultipleMove(moveResult As CanMoveDocumentResult) As CanMoveDocumentsResult
            ' Works only because both enums share numbering, e.g. IsEncrypted is 3 and
            ' TitleAlreadyExists is 9 in each.
            Return CType(moveResult, CanMoveDocumentsResult)
        End Function


        ''' <summary>
        ''' The cast maps by numeric value, not by name: each member up to NameAlreadyExists becomes the
        ''' CanMoveFileFoldersResult member at the same position. Later members are mapped explicitly.
        ''' </summary>
        Public Shared Function CanMoveFileFolderToMultipleMove(moveResult As CanMoveFileFolderResult) As CanMoveFileFoldersResult
            ' Without these cases the cast would misread values: SourceIsAncestor (11) has no
            ' member at 11 in the plural enum, and CannotMoveToImageVideEmailFolder (8) would come
            ' out as SourceIsAncestor, which is 8 there.
            Select Case moveResult
                Case CanMoveFileFolderResult.SourceIsAncestor
                    Return CanMoveFileFoldersResult.SourceIsAncestor
                ' These three target-specific refusals have no plural counterpart, so they
                ' collapse to the generic No.
                Case CanMoveFileFolderResult.CannotMoveToImageVideEmailFolder, CanMoveFileFolderResult.IncorrectTargetLocation, CanMoveFileFolderResult.TargetLocationCaseLocked
                    Return CanMoveFileFoldersResult.No
            End Select
            Return CType(moveResult, CanMoveFileFoldersResult)
        End Function

        Public Shared Function DocumentToNode(document As Fundamentals.Model.Document) As Fundamentals.Model.Nodes.Document
            Return Fundamentals.Model.Nodes.Document.Create(document)
        End Function

        ''' <summary>
        ''' A Nothing list is refused (False) while an empty list is allowed (True); otherwise every
        ''' folder must pass the node-target check, stopping at the first failure.
        ''' </summary>
        Public Shared Function CanMoveFavouriteFolders(favouriteFolderList As GartaNiaObjectList(Of FavouriteFolder), target As NodeBase, provider As Provider) As Boolean
            If favouriteFolderList Is Nothing Then Return False
            For Each folder In favouriteFolderList
                Dim canMove = CanMoveFavouriteFolder(folder, target, provider)
                If Not canMove Then Return canMove
            Next
            Return True
        End Function

        ''' <summary>
        ''' Same list rules as the node-target overload, but each folder is only compared with the
        ''' target folder by id, with no tree lookup.
        ''' </summary>
        Public Shared Function CanMoveFavouriteFolders(favouriteFolderList As GartaNiaObjectList(Of FavouriteFolder), target As FavouriteFolder) As Boolean
            If favouriteFolderList Is Nothing Then Return False
            For Each folder In favouriteFolderList
                Dim canMove = CanMoveFavouriteFolder(folder, target)
                If Not canMove Then Return canMove
            Next
            Return True
        End Function

        ''' <summary>
        ''' Refuses moving a favourite folder into itself or into any node whose tree path contains
        ''' it, which would place the folder inside its own subtree. Both the id and the
        ''' FavouriteFolder node type must match, so a node of another type with the same id does
        ''' not block the move.
        ''' </summary>
        Public Shared Function CanMoveFavouriteFolder(favouriteFolder As FavouriteFolder, target As NodeBase, provider As Provider) As Boolean
            If favouriteFolder.FavouriteFolderId = target.Id AndAlso target.NodeType = NodeType.FavouriteFolder Then Return False

            ' The target's tree path is loaded from the provider on every call, so the list
            ' overload repeats this lookup once per folder.
            If NodeBase.GetTreePath(provider, target.Id, target.NodeType, target.NodeType).Any(Function(n) n.Id = favouriteFolder.FavouriteFolderId AndAlso n.NodeType = NodeType.FavouriteFolder) Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Only blocks moving a folder onto itself; deeper nesting is not examined here, unlike the
        ''' NodeBase overload.
        ''' </summary>
        Public Shared Function CanMoveFavouriteFolder(favouriteFolder As FavouriteFolder, target As FavouriteFolder) As Boolean
            If favouriteFolder.FavouriteFolderId = target.FavouriteFolderId Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Guards shared by CanMoveFile and CanMoveFileShortCut, checked in order with the first
        ''' match returned; a destination file that is both PAC-referenced and locked reports
        ''' CannotMoveToPACItem. Each cast is guarded by NodeType, so the destination's concrete
        ''' class must agree with its NodeType or CType throws.
        ''' </summary>
        Private Shared Function CanMoveSourceToDestination(source As NodeBase, destination As NodeBase) As CanMoveFileResult

            If destination.NodeType = NodeType.File AndAlso CType(destination, Fundamentals.Model.Nodes.File).PACReferenceId > 0 Then Return CanMoveFileResult.CannotMoveToPACItem
            If destination.NodeType = NodeType.File AndAlso CType(destination, Fundamentals.Model.Nodes.File).Locked Then Return CanMoveFileResult.CannotMoveToLockedFile

            If destination.NodeType = NodeType.FileFolder AndAlso CType(destination, Fundamentals.Model.Nodes.FileFolder).PACReferenceId > 0 Then Return CanMoveFileResult.CannotMoveToPACItem
            If destination.NodeType = NodeType.FileFolder AndAlso CType(destination, Fundamentals.Model.Nodes.FileFolder).ParentFileIsLocked Then Return CanMoveFileResult.ParentFileIsLocked
            ' Appointments folders reject files regardless of permissions.
            If destination.NodeType = NodeType.FileFolder AndAlso CType(destination, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Appointments Then Return CanMoveFileResult.CannotMoveToAgendaFolder

            If destination.NodeType = NodeType.File AndAlso CType(destination, Fundamentals.Model.Nodes.File).IsGeneralArchive Then Return CanMoveFileResult.CannotMoveFileToGeneralArchive


            ' A folder whose parent file is the general archive is refused the same way as the
            ' archive file itself.
            If destination.NodeType = NodeType.FileFolder AndAlso CType(destination, Fundamentals.Model.Nodes.FileFolder).IsParentFileGeneralArchive Then Return CanMoveFileResult.CannotMoveFileToGeneralArchive


            ' PACReferenceId is converted to Boolean here, so any nonzero value refuses moving
            ' that source.
            If TypeOf source Is Fundamentals.Model.Nodes.File AndAlso CType(source, Fundamentals.Model.Nodes.File).PACReferenceId Then Return CanMoveFileResult.CannotMoveFromPACFile


            ' Checked last, so a destination that is locked or PAC-referenced is reported for that
            ' reason even when it is also the source.
            If NodeHelper.IsTargetIsTheSourceNode(source, destination) Then Return CanMoveFileResult.DestinationIsSource

            Return CanMoveFileResult.Yes

        End Function

        ''' <summary>
        ''' True as soon as one node's parent is the destination, meaning that node would stay where
        ''' it already is; an empty list gives False.
        ''' </summary>
        Public Shared Function IsTargetParentForAnyMovedNode(nodeToMoveList As GartaNiaObjectList(Of NodeBase), destinationNode As NodeBase) As Boolean
            Dim destinationNodeType = destinationNode.NodeType
            For Each node In nodeToMoveList
                If NodeHelper.IsTargetNodeIsTheParentNode(node, destinationNode) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Source-only check with no destination: a nonzero PACReferenceId gives No before any
        ''' permission is asked, otherwise MoveFileV2 on the file decides.
        ''' </summary>
        Public Shared Function CanMoveFile(source As Fundamentals.Model.Nodes.File, provider As Provider, disablePermissionCache As Boolean) As CanMoveFileResult

            If TypeOf source Is Fundamentals.Model.Nodes.File AndAlso source.PACReferenceId Then Return CanMoveFileResult.No

            If Not P.HasPermission(source, PermissionConstants.PermissionNumbers.MoveFileV2, provider, disablePermissionCache) Then Return CanMoveFileResult.NoPermissionToMove

            Return CanMoveFileResult.Yes

        End Function

        ''' <summary>
        ''' Same rules as the Nodes.File overload, applied to the organization hierarchy file type.
        ''' </summary>
        Public Shared Function CanMoveFile(source As Fundamentals.Model.HierachyItems.Organization.File, provider As Provider, disablePermissionCache As Boolean) As CanMoveFileResult

            If TypeOf source Is Fundamentals.Model.HierachyItems.Organization.File AndAlso source.PACReferenceId Then Return CanMoveFileResult.No

            If Not P.HasPermission(source, PermissionConstants.PermissionNumbers.MoveFileV2, provider, disablePermissionCache) Then Return CanMoveFileResult.NoPermissionToMove

            Return CanMoveFileResult.Yes

        End Function

        ''' <summary>
        ''' Order: destination rules from CanMoveSourceToDestination, then the ancestor check, then
        ''' MoveFileV2 on the source, then a create permission on the destination. Example: moving a
        ''' file into one of its own subfolders yields SourceIsAncestor even if the user lacks
        ''' MoveFileV2, unless a destination rule matched first. Destinations that are not OU,
        ''' OUFolder, File or FileFolder skip the create check and return Yes.
        ''' </summary>
        Public Shared Function CanMoveFile(source As Fundamentals.Model.Nodes.File, destination As NodeBase, provider As Provider, disablePermissionCache As Boolean) As CanMoveFileResult
            Dim values = CanMoveFileResult.Yes

            Dim caseProvider = provider

            values = CanMoveSourceToDestination(source, destination)
            If values <> CanMoveFileResult.Yes Then Return values

            ' Uses the destination's stored path, so a destination anywhere below the source file
            ' is refused.
            If IsTargetNodeIsAncestorNode(caseProvider, source, destination) Then Return CanMoveFileResult.SourceIsAncestor

            If Not P.HasPermission(source, PermissionConstants.PermissionNumbers.MoveFileV2, provider:=caseProvider,
                                   disablePermissionCache) Then Return CanMoveFileResult.NoPermissionToMove

            ' OU and OUFolder destinations need CreateFileInOUFolder, while file and file folder
            ' destinations both need CreateFileIncasefile.
            If TypeOf destination Is OU OrElse TypeOf destination Is Fundamentals.Model.Nodes.OUFolder Then
                If Not P.HasPermission(destination, PermissionConstants.PermissionNumbers.CreateFileInOUFolder, provider:=caseProvider,
                                       disablePermissionCache) Then Return CanMoveFileResult.NoPermissionToCreateFileInTarget
            ElseIf TypeOf destination Is Fundamentals.Model.Nodes.File Then
                If Not P.HasPermission(destination, PermissionConstants.PermissionNumbers.CreateFileIncasefile, provider:=caseProvider,
                                       disablePermissionCache) Then Return CanMoveFileResult.NoPermissionToCreateFileInTarget
            ElseIf TypeOf destination Is Fundamentals.Model.Nodes.FileFolder Then
                If Not P.HasPermission(destination, PermissionConstants.PermissionNumbers.CreateFileIncasefile, provider:=caseProvider,
                                       disablePermissionCache) Then Return CanMoveFileResult.NoPermissionToCreateFileInTarget
            End If

            ' values still holds the Yes returned by CanMoveSourceToDestination at this point.
            Return values
        End Function

        ''' <summary>
        ''' Nothing and node types other than File, FileFolder and FormFolder count as unlocked. A
        ''' File reports its own Locked flag, while the folder types report their ParentFileIsLocked
        ''' flag.
        ''' </summary>
        Public Shared Function ParentFileIsLocked(parentObject As NodeBase) As Boolean
            If parentObject Is Nothing Then Return False
            If parentObject.NodeType = NodeType.File Then Return DirectCast(parentObject, Fundamentals.Model.Nodes.File).Locked
            If parentObject.NodeType = NodeType.FileFolder Then Return CType(parentObject, Fundamentals.Model.Nodes.FileFolder).ParentFileIsLocked
            If parentObject.NodeType = NodeType.FormFolder Then Return CType(parentObject, FormFolder).ParentFileIsLocked
            Return False
        End Function

        ''' <summary>
        ''' A PAC-referenced organization file shortcut cannot be moved; no permission is checked
        ''' here.
        ''' </summary>
        Public Shared Function CanMoveFileShortCut(source As Fundamentals.Model.HierachyItems.Organization.File) As CanMoveFileResult
            If TypeOf source Is Fundamentals.Model.HierachyItems.Organization.File AndAlso source.PACReferenceId Then Return CanMoveFileResult.No
            Return CanMoveFileResult.Yes
        End Function

        Public Shared Function CanMoveFileShortCut(source As Fundamentals.Model.Nodes.File) As CanMoveFileResult

            ' AndAlso skips the PACReferenceId read when source is Nothing, which then falls
            ' through to Yes.
            If TypeOf source Is Fundamentals.Model.Nodes.File AndAlso source.PACReferenceId Then Return CanMoveFileResult.No

            Return CanMoveFileResult.Yes

        End Function

        ''' <summary>
        ''' Any typed file folder (FolderType other than Undefined) refuses shortcuts before the
        ''' shared destination rules run. The source's parent is then loaded, a move onto that same
        ''' parent gives No, and ManageShortcutsToCasesFromRootFolder is required on both the parent
        ''' and the destination. The destination type check comes last, so for an unsupported
        ''' destination a missing permission is reported first.
        ''' </summary>
        Public Shared Function CanMoveFileShortCut(source As NodeBase, destination As NodeBase, provider As Provider, disablePermissionCache As Boolean) As CanMoveFileResult

            If TypeOf destination Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(destination, Fundamentals.Model.Nodes.FileFolder).FolderType <> Fundamentals.Model.FileFolder.FolderTypes.Undefined Then Return CanMoveFileResult.No

            Dim canMoveSourceToDestinationResult As CanMoveFileResult = CanMoveSourceToDestination(source, destination)
            If canMoveSourceToDestinationResult <> CanMoveFileResult.Yes Then Return canMoveSourceToDestinationResult

            ' The parent is looked up from the provider by the source's Parent id and
            ' ParentNodeType, and the checks below use it rather than the source itself.
            Dim parent As NodeBase = NodeBase.LoadByIdAndType(provider, source.[Parent], source.ParentNodeType, False)

            If (parent.Id = destination.Id AndAlso parent.NodeType = destination.NodeType) Then Return CanMoveFileResult.No

            If Not P.HasPermission(parent, PermissionConstants.PermissionNumbers.ManageShortcutsToCasesFromRootFolder, provider, disablePermissionCache) Then Return CanMoveFileResult.NoPermissionToManageShortcuts
            If Not P.HasPermission(destination, PermissionConstants.PermissionNumbers.ManageShortcutsToCasesFromRootFolder, provider, disablePermissionCache) Then Return CanMoveFileResult.NoPermissionToManageShortcutsInTarget

            If Not ((TypeOf destination Is OU) OrElse (TypeOf destination Is Fundamentals.Model.Nodes.OUFolder) OrElse (TypeOf destination Is Fundamentals.Model.Nodes.File) OrElse (TypeOf destination Is Fundamentals.Model.Nodes.FileFolder)) Then Return CanMoveFileResult.No

            Return CanMoveFileResult.Yes
        End Function

        ''' <summary>
        ''' All three conditions must hold. The node type lists are built before the return in every
        ''' case, but AndAlso skips CanManageDestination and the matrix lookup once an earlier
        ''' condition is False. The first condition rejects a destination that is the parent of any
        ''' source or lies inside any source.
        ''' </summary>
        Public Shared Function CanMoveSourcesToDestination(sources As GartaNiaObjectList(Of NodeBase), destination As NodeBase, provider As Provider) As Boolean
            Dim notTargetIsParentForAnyMovedNode As Boolean = (Not IsTargetParentForAnyMovedNode(sources, destination) AndAlso Not IsTargetNodeIsAncestorNode(provider, sources, destination))
            Dim sourcesNodeTypeList = CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetObjectsNodeTypeObjectIdentTypeList(sources)
            Dim targetOjects = CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix.GetTargetObjectIdentType(destination)
            Return (notTargetIsParentForAnyMovedNode AndAlso
                    FileStatusManageAbilityCheck.CanManageDestination(destination, sources, provider) AndAlso
                    CopyCutPasteMoveOperations.MultipleObjectsMoveAbitilyMaxtix.IsAllowedToMoveMultipleObjects(sourcesNodeTypeList, targetOjects))
        End Function

        ''' <summary>
        ''' A Nothing destination or an ErrandsFolder virtual node gets no path and yields False.
        ''' Otherwise the source counts as an ancestor when its node type and id both appear on the
        ''' destination's path.
        ''' </summary>
        Public Shared Function IsTargetNodeIsAncestorNode(provider As Provider, sourceNode As NodeBase, destinationNode As NodeBase) As Boolean
            Dim destinationNodePath As GartaNiaObjectList(Of PathElement) = Nothing

            If destinationNode IsNot Nothing AndAlso (destinationNode.NodeType <> NodeType.VirtualNode OrElse CType(destinationNode, VirtualNode).VirtualNodeType <> VirtualNodeType.ErrandsFolder) Then
                destinationNodePath = PathElement.GetPath(provider, destinationNode.Id, destinationNode.NodeType)

            End If

            If destinationNodePath IsNot Nothing AndAlso destinationNodePath.Any(Function(n) n.Type = sourceNode.NodeType AndAlso n.Id = sourceNode.Id) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' True if any source is an ancestor of the destination; each source triggers its own path
        ''' load, and an empty list gives False.
        ''' </summary>
        Public Shared Function IsTargetNodeIsAncestorNode(provider As Provider, sources As GartaNiaObjectList(Of NodeBase), destinationNode As NodeBase) As Boolean

            Return sources.Any(Function(s) IsTargetNodeIsAncestorNode(provider, s, destinationNode))

        End Function
    End Class
End Namespace
