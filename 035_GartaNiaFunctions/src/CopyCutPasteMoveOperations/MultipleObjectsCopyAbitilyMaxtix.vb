' Decides whether a multi-object selection may be copied, using a lazily built static table that
' maps a source type to the target types it may be copied into. Every public check turns each
' selected item into an ObjectIdentType with NodeTypeToObjectIdentType and looks it up in the
' table. The first item that has no row, or whose row lacks the target, makes the whole check
' fail. The NodeBase-target overload converts the target and delegates, and the target-free
' overload only checks that each item has a row.
Imports CommonEnums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.CopyCutPaste
Imports GartaNia.Fundamentals.Model.Nodes

Namespace CopyCutPasteMoveOperations
    Public Class MultipleObjectsCopyAbitilyMaxtix
        Inherits Functions.CopyCutPasteMoveOperations.MultipleObjectsAbilityMatrix
        ''' <summary>
        ''' The table is built on first read and then reused. Rows are keyed by the Integer value of
        ''' a NodeType constant, and each row lists the ObjectIdentType targets allowed for that
        ''' source. Because the key type is Integer, a lookup with an ObjectIdentType matches a row
        ''' only when the two values are numerically equal.
        ''' </summary>
        Private Shared ReadOnly Property CopyAbilityMatrix As Dictionary(Of Integer, List(Of ObjectIdentType))
            Get
                If _CopyAbilityMatrix Is Nothing Then
                    _CopyAbilityMatrix = New Dictionary(Of Integer, List(Of ObjectIdentType))

                    ' Each row is added before it is filled, since Item on a key not yet added
                    ' would throw KeyNotFoundException. Adding an existing key again would throw
                    ' ArgumentException, so every row needs its own key.
                    _CopyAbilityMatrix.Add(NodeType.File_Folder_OU_Folder_OU, New List(Of ObjectIdentType))
                    _CopyAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.File)
                    _CopyAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.FileShortCut)
                    _CopyAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.FileFolder)
                    _CopyAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.OUFolder)
                    _CopyAbilityMatrix.Item(NodeType.File_Folder_OU_Folder_OU).Add(ObjectIdentType.OU)

                    _CopyAbilityMatrix.Add(NodeType.Document, New List(Of ObjectIdentType))
                    _CopyAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.File)
                    _CopyAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.FileShortCut)
                    _CopyAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.FileFolder)
                    _CopyAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.Document)
                    _CopyAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.Picture)
                    _CopyAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.Video)
                    _CopyAbilityMatrix.Item(NodeType.Document).Add(ObjectIdentType.Email)

                    ' The Picture row has no Picture, Video or Email target, so such sources are
                    ' refused for those targets even though the Document row allows them.
                    _CopyAbilityMatrix.Add(NodeType.Picture, New List(Of ObjectIdentType))
                    _CopyAbilityMatrix.Item(NodeType.Picture).Add(ObjectIdentType.File)
                    _CopyAbilityMatrix.Item(NodeType.Picture).Add(ObjectIdentType.FileShortCut)
                    _CopyAbilityMatrix.Item(NodeType.Picture).Add(ObjectIdentType.FileFolder)
                    _CopyAbilityMatrix.Item(NodeType.Picture).Add(ObjectIdentType.Document)
                    _CopyAbilityMatrix.Item(NodeType.Picture).Add(ObjectIdentType.DocumentShortCut)

                    _CopyAbilityMatrix.Add(NodeType.DocumentFolder_Process_ToDoList_Actions_OU_Forms, New List(Of ObjectIdentType))
                    _CopyAbilityMatrix.Item(NodeType.DocumentFolder_Process_ToDoList_Actions_OU_Forms).Add(ObjectIdentType.File)
                    _CopyAbilityMatrix.Item(NodeType.DocumentFolder_Process_ToDoList_Actions_OU_Forms).Add(ObjectIdentType.FileShortCut)
                    _CopyAbilityMatrix.Item(NodeType.DocumentFolder_Process_ToDoList_Actions_OU_Forms).Add(ObjectIdentType.FileFolder)
                    _CopyAbilityMatrix.Item(NodeType.DocumentFolder_Process_ToDoList_Actions_OU_Forms).Add(ObjectIdentType.EmailFolder)
                    _CopyAbilityMatrix.Item(NodeType.DocumentFolder_Process_ToDoList_Actions_OU_Forms).Add(ObjectIdentType.Document)
                    _CopyAbilityMatrix.Item(NodeType.DocumentFolder_Process_ToDoList_Actions_OU_Forms).Add(ObjectIdentType.DocumentShortCut)

                    _CopyAbilityMatrix.Add(NodeType.MediaFolder, New List(Of ObjectIdentType))
                    _CopyAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.File)
                    _CopyAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.FileShortCut)
                    _CopyAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.FileFolder)
                    _CopyAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.MediaFolder)
                    _CopyAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.Picture)
                    _CopyAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.Document)
                    _CopyAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.Video)
                    _CopyAbilityMatrix.Item(NodeType.MediaFolder).Add(ObjectIdentType.Email)

                    _CopyAbilityMatrix.Add(NodeType.Video, New List(Of ObjectIdentType))
                    _CopyAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.File)
                    _CopyAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.FileShortCut)
                    _CopyAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.FileFolder)
                    _CopyAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.MediaFolder)
                    _CopyAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.Video)
                    _CopyAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.Document)
                    _CopyAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.Picture)
                    _CopyAbilityMatrix.Item(NodeType.Video).Add(ObjectIdentType.Email)

                    _CopyAbilityMatrix.Add(NodeType.Email_Folder, New List(Of ObjectIdentType))
                    _CopyAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.File)
                    _CopyAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.FileShortCut)
                    _CopyAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.FileFolder)
                    _CopyAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.EmailFolder)
                    _CopyAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.Video)
                    _CopyAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.Document)
                    _CopyAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.Picture)
                    _CopyAbilityMatrix.Item(NodeType.Email_Folder).Add(ObjectIdentType.Email)
                End If

                Return _CopyAbilityMatrix
            End Get
        End Property
        ''' <summary>
        ''' Backing store for CopyAbilityMatrix. It is Nothing until the first read and is never
        ''' reset here, so the rows are built once.
        ''' </summary>
        Private Shared _CopyAbilityMatrix As Dictionary(Of Integer, List(Of ObjectIdentType))

        ''' <summary>
        ''' Returns True only when every item's row contains target, and a Nothing or empty list
        ''' returns False. Example: two items mapping to the Document row with a Video target pass.
        ''' A third item mapping to the Picture row makes the loop return False at that item,
        ''' because that row has no Video.
        ''' </summary>
        Public Shared Function IsAllowedToCopyMultipleObjectsIntoTarget(list As GartaNiaObjectList(Of ObjectIdent), target As ObjectIdentType) As Boolean
            If list Is Nothing OrElse list.Count = 0 Then
                Return False
            End If

            For Each obj As ObjectIdent In list
                ' The looked-up key is derived from the item's NodeBase, not taken from the
                ' ObjectIdent directly.
                Dim source As ObjectIdentType = NodeTypeToObjectIdentType(obj.NodeBase)

                ' AndAlso short-circuits, so Item is never read for a missing key, which would
                ' throw. A source with no row counts as not copyable.
                If CopyAbilityMatrix.ContainsKey(source) AndAlso CopyAbilityMatrix.Item(source).Contains(target) Then
                    ' yes alloed
                Else
                    Return False
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Converts the target node with GetTargetObjectIdentType, then applies exactly the
        ''' per-item rules of the overload above.
        ''' </summary>
        Public Shared Function IsAllowedToCopyMultipleObjectsIntoTarget(list As GartaNiaObjectList(Of ObjectIdent), target As NodeBase) As Boolean
            Return IsAllowedToCopyMultipleObjectsIntoTarget(list, GetTargetObjectIdentType(target))
        End Function

        ''' <summary>
        ''' Checks only that each node's type has a row, ignoring targets, so it tells whether
        ''' copying is possible at all before a target is chosen. Nothing or empty returns False.
        ''' </summary>
        Public Shared Function IsAllowedToCopyMultipleObjects(list As GartaNiaObjectList(Of NodeBase)) As Boolean
            If list Is Nothing OrElse list.Count = 0 Then
                Return False
            End If

            For Each node As NodeBase In list
                If CopyAbilityMatrix.ContainsKey(NodeTypeToObjectIdentType(node)) Then
                    ' yes alloed
                Else
                    Return False
                End If
            Next

            Return True
        End Function
        ''' <summary>
        ''' Works on types that are already converted. It has no empty-list guard, so an empty list
        ''' returns True, unlike the other overloads.
        ''' </summary>
        Public Shared Function IsAllowedToCopyMultipleObjects(objectsNodeTypeObjectIdentTypeList As GartaNiaObjectList(Of ObjectIdentType), target As ObjectIdentType) As Boolean
            For Each type As ObjectIdentType In objectsNodeTypeObjectIdentTypeList
                If CopyAbilityMatrix.ContainsKey(type) AndAlso CopyAbilityMatrix.Item(type).Contains(target) Then
                    ' yes alloed
                Else
                    Return False
                End If
            Next

            Return True
        End Function
    End Class

End Namespace
