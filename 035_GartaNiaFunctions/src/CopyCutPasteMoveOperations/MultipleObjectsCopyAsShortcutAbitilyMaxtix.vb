' Decides whether a multi-object selection may be copied as shortcuts, using its own lazily built
' static table of source type to allowed target types. The checks mirror the plain copy rules.
' Each item is converted with NodeTypeToObjectIdentType and looked up, and the first item without
' a row or without the target in its row fails the whole check. This table is separate from the
' plain copy table, so editing one leaves the other unchanged.
Imports CommonEnums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.CopyCutPaste
Imports GartaNia.Fundamentals.Model.Nodes

Namespace CopyCutPasteMoveOperations
    Public Class MultipleObjectsCopyAsShortcutAbitilyMaxtix
        Inherits Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix
        ''' <summary>
        ''' There are only five source rows: Document, MediaFolder, Video, Email_Folder and
        ''' File_Folder_OU_Folder_OU. A source that converts to any other value, such as Picture,
        ''' can never be copied as a shortcut. Keys are Integer, so an ObjectIdentType lookup
        ''' matches a row by numeric value.
        ''' </summary>
        Private Shared ReadOnly Property CopyAsShortcutAbilityMatrix As Dictionary(Of Integer, List(Of ObjectIdentType))
            Get
                If _CopyAsShortcutAbilityMatrix Is Nothing Then
                    _CopyAsShortcutAbilityMatrix = New Dictionary(Of Integer, List(Of ObjectIdentType))

                    ' Each row is added before its targets, because Item on a missing key would
                    ' throw. DocumentShortCut is a target in every row except
                    ' File_Folder_OU_Folder_OU.
                    _CopyAsShortcutAbilityMatrix.Add(NodeType.Document, New List(Of ObjectIdentType))
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.Document)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.DocumentShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.File)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.FileShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.FileFolder)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.Picture)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.Video)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.Email)

                    _CopyAsShortcutAbilityMatrix.Add(NodeType.MediaFolder, New List(Of ObjectIdentType))
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.Document)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.DocumentShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.File)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.FileShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.FileFolder)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.Picture)

                    ' The Video row accepts a Video target but no Picture or Email target, so
                    ' checking a Video source against a Picture target returns False.
                    _CopyAsShortcutAbilityMatrix.Add(NodeType.Video, New List(Of ObjectIdentType))
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.Document)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.DocumentShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.File)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.FileShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.FileFolder)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.Video)

                    _CopyAsShortcutAbilityMatrix.Add(NodeType.Email_Folder, New List(Of ObjectIdentType))
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.Document)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.DocumentShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.File)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.FileShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.FileFolder)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.Email)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.EmailFolder)

                    _CopyAsShortcutAbilityMatrix.Add(NodeType.File_Folder_OU_Folder_OU, New List(Of ObjectIdentType))
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.OU)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.OUFolder)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.File)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.FileShortCut)
                    _CopyAsShortcutAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.FileFolder)
                End If

                Return _CopyAsShortcutAbilityMatrix
            End Get
        End Property
        ''' <summary>
        ''' Nothing until CopyAsShortcutAbilityMatrix is first read, then kept for the rest of the
        ''' process.
        ''' </summary>
        Private Shared _CopyAsShortcutAbilityMatrix As Dictionary(Of Integer, List(Of ObjectIdentType))

        ''' <summary>
        ''' Returns True only when every item's row contains target, and a Nothing or empty list
        ''' returns False. Example: items mapping to the Email_Folder row pass with an EmailFolder
        ''' target. An item mapping to the MediaFolder row fails at that point, since that row has
        ''' no EmailFolder.
        ''' </summary>
        Public Shared Function IsAllowedToCopyAsShortcutMultipleObjectsIntoTarget(list As GartaNiaObjectList(Of ObjectIdent), target As ObjectIdentType) As Boolean
            If list Is Nothing OrElse list.Count = 0 Then
                Return False
            End If

            For Each obj As ObjectIdent In list
                Dim source As ObjectIdentType = NodeTypeToObjectIdentType(obj.NodeBase)

                ' AndAlso keeps Item from being read for a missing key, which would throw.
                If CopyAsShortcutAbilityMatrix.ContainsKey(source) AndAlso CopyAsShortcutAbilityMatrix.Item(source).Contains(target) Then
                    ' yes alloed
                Else
                    Return False
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Converts the target node with GetTargetObjectIdentType and applies the same per-item
        ''' rules.
        ''' </summary>
        Public Shared Function IsAllowedToCopyAsShortcutMultipleObjectsIntoTarget(list As GartaNiaObjectList(Of ObjectIdent), target As NodeBase) As Boolean
            Return IsAllowedToCopyAsShortcutMultipleObjectsIntoTarget(list, GetTargetObjectIdentType(target))
        End Function

        ''' <summary>
        ''' Requires only that each node has a row, ignoring targets, so it decides whether shortcut
        ''' copying is offered at all. Nothing or empty returns False.
        ''' </summary>
        Public Shared Function IsAllowedToCopyAsShortcutMultipleObjects(list As GartaNiaObjectList(Of NodeBase)) As Boolean
            If list Is Nothing OrElse list.Count = 0 Then
                Return False
            End If

            For Each node As NodeBase In list
                If CopyAsShortcutAbilityMatrix.ContainsKey(NodeTypeToObjectIdentType(node)) Then
                    ' yes alloed
                Else
                    Return False
                End If
            Next

            Return True
        End Function
        ''' <summary>
        ''' Works on types that are already converted. With no empty-list guard, an empty list
        ''' returns True.
        ''' </summary>
        Public Shared Function IsAllowedToCopyAsShortcutMultipleObjects(objectsNodeTypeObjectIdentTypeList As GartaNiaObjectList(Of ObjectIdentType), target As ObjectIdentType) As Boolean
            For Each type As ObjectIdentType In objectsNodeTypeObjectIdentTypeList
                If CopyAsShortcutAbilityMatrix.ContainsKey(type) AndAlso CopyAsShortcutAbilityMatrix.Item(type).Contains(target) Then
                    ' yes alloed
                Else
                    Return False
                End If
            Next

            Return True
        End Function
    End Class

End Namespace
