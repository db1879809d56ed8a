Namespace Global.GartaNia.Web

    Partial Public Class MoveHelper

        ''' <summary>
        ''' The checks on the document itself come first (CanMoveDocument without a target); then
        ''' the target must accept it: a shortcut needs the shortcut permission there, a document
        ''' needs a target whose case is not locked and the right to create documents in it.
        ''' </summary>
        Public Shared Function CanMoveDocument(document As Fundamentals.Model.Document, target As Fundamentals.Model.Nodes.NodeBase, provider As Fundamentals.Model.Provider, disablePermissionCache As Boolean) As CanMoveDocumentResult
            Dim result = CanMoveDocument(document, provider, disablePermissionCache)
            If result <> CanMoveDocumentResult.Yes Then Return result
            If target Is Nothing Then Return CanMoveDocumentResult.No

            If document.IsShortcut Then
                If Not Functions.P.HasPermission(target, Functions.PermissionConstants.PermissionNumbers.ManageShortcutsToCasesFromRootFolder, provider, disablePermissionCache) Then
                    Return CanMoveDocumentResult.NoPermissionToManageShortcutsInTarget
                End If
                Return CanMoveDocumentResult.Yes
            End If

            If ParentFileIsLocked(target) Then Return CanMoveDocumentResult.TargetFileStatusNoNewDocuments

            If Not Functions.P.HasPermission(target, Fundamentals.Enums.[Function].Document_Create, provider, disablePermissionCache) Then
                Return CanMoveDocumentResult.NoPermissionToCreateDocumentInTarget
            End If

            Return CanMoveDocumentResult.Yes
        End Function

        ''' <summary>
        ''' A folder may go into a case or a plain folder of a case, never into itself or below
        ''' itself, nor into an image, video, e-mail or appointment folder or a locked case. The
        ''' folder needs the move permission and the target the right to create folders.
        ''' </summary>
        Public Shared Function CanMoveFileFolder(fileFolder As Fundamentals.Model.Nodes.FileFolder, target As Fundamentals.Model.Nodes.NodeBase, provider As Fundamentals.Model.Provider, disablePermissionCache As Boolean) As CanMoveFileFolderResult
            If fileFolder Is Nothing OrElse target Is Nothing Then Return CanMoveFileFolderResult.No

            If Functions.NodeHelper.IsTargetIsTheSourceNode(fileFolder, target) Then Return CanMoveFileFolderResult.TargetIsInsideSourceFileFolder
            If IsTargetNodeIsAncestorNode(provider, fileFolder, target) Then Return CanMoveFileFolderResult.SourceIsAncestor

            If Not (TypeOf target Is Fundamentals.Model.Nodes.File OrElse TypeOf target Is Fundamentals.Model.Nodes.FileFolder) Then
                Return CanMoveFileFolderResult.IncorrectTargetLocation
            End If

            If TypeOf target Is Fundamentals.Model.Nodes.FileFolder AndAlso
               CType(target, Fundamentals.Model.Nodes.FileFolder).FolderType <> Fundamentals.Model.FileFolder.FolderTypes.Undefined Then
                Return CanMoveFileFolderResult.CannotMoveToImageVideEmailFolder
            End If

            If ParentFileIsLocked(target) Then Return CanMoveFileFolderResult.TargetLocationCaseLocked

            If Not Functions.P.HasPermission(fileFolder, Fundamentals.Enums.[Function].File_FileFolderMoveGlobal, provider, disablePermissionCache) Then
                Return CanMoveFileFolderResult.NoPermissionToMove
            End If

            If Not Functions.P.HasPermission(target, Fundamentals.Enums.[Function].File_CreateFileFolder, provider, disablePermissionCache) Then
                Return CanMoveFileFolderResult.NoPermissionToCreateFileFolderInTarget
            End If

            Return CanMoveFileFolderResult.Yes
        End Function

    End Class

End Namespace
