' Decides whether a selection of objects may be moved onto a target by looking the objects up in a
' shared table that is built once and then reused. Each public overload first reduces its inputs
' to ObjectIdentType values through conversion helpers of the base class. For every source type it
' then requires that the table has an entry keyed by that type's integer value, and, when a target
' is given, that the entry's list contains the target type. The first source that fails rejects
' the whole selection, so a move is accepted only for all objects together.
Imports Common_Enums.CopyCutPasteEnum
Imports GartaNia.Fundamentals.EnumsOrTupples
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.CopyCutPaste
Imports GartaNia.Fundamentals.Model.Nodes

Namespace CopyCutPasteMoveOperations

''' <summary>
''' contains a relation matrix to check if MOVE is allowed for source and target
''' </summary>
Public Class MultipleObjectsMoveAbitilyMaxtix
    Inherits MultipleObjectsAbilityMatrix

    ''' <summary>
    ''' Backing field for MoveAbilityMatrix; it stays Nothing until the property's first access
    ''' fills it, and is shared by every call after that. Keys are compared against ObjectIdentType
    ''' values converted to Integer.
    ''' </summary>
    Private Shared _MoveAbilityMatrix As Dictionary(Of Integer, List(Of ObjectIdentType))

    ''' <summary>
    ''' Check if all ObjectIdent in the list can be moved to NodeBaseTarget-Object
    ''' </summary>
    ''' <param name="list">List of ObjectIdent to be moved</param>
    ''' <param name="target">NodeBaseTarget-Object</param>
    ''' <returns>True, if all objects in the list can be moved the to target</returns>
    Public Shared Function IsAllowedToMoveMultipleObjectsIntoTarget(ByVal list As GartaNiaObjectList(Of ObjectIdent), ByVal target As ObjectIdentType) As Boolean
        ' A missing or empty selection is treated as not movable rather than trivially allowed.
        If list Is Nothing OrElse list.Count = 0 Then
            Return False
        End If

        For Each item In list
            ' The source type comes from the item's NodeBase, not from the ObjectIdent itself, so
            ' the same conversion is used as in the NodeBase overloads.
            Dim ot As ObjectIdentType = NodeTypeToObjectIdentType(item.NodeBase)

            ' The source type is the dictionary key and the target is searched in that key's list.
            ' For example, a source whose value is 2 with target File finds File in the list and
            ' passes; with target OU it returns False.
            If Not MoveAbilityMatrix.ContainsKey(ot) OrElse Not MoveAbilityMatrix(ot).Contains(target) Then
                Return False
            End If
        Next

        ' Reached only when every item passed both the key check and the list check.
        Return True
    End Function

    ''' <summary>
    ''' Check if all ObjectIdent in the list can be moved to NodeBaseTarget-Object
    ''' </summary>
    ''' <param name="nodeBaseList">List of ObjectIdent to be moved</param>
    ''' <param name="targetNodeBase">NodeBaseTarget-Object</param>
    ''' <returns>True, if all objects in the list can be moved the to target</returns>
    Public Shared Function IsAllowedToMoveMultipleObjectsIntoTarget(ByVal nodeBaseList As GartaNiaObjectList(Of NodeBase), ByVal targetNodeBase As NodeBase) As Boolean
        ' Same empty-input rule as the ObjectIdent overload.
        If nodeBaseList Is Nothing OrElse nodeBaseList.Count = 0 Then
            Return False
        End If

        ' calculate ObjectIdentTyp of target
        Dim targetObjectIdentType As ObjectIdentType = NodeTypeToObjectIdentType(targetNodeBase)

        ' Collects distinct source types so that a selection with many objects of one type is
        ' checked against the table only once per type.
        Dim list As GartaNiaObjectList(Of ObjectIdentType) = New GartaNiaObjectList(Of ObjectIdentType)
        For Each nodeBaseItem In nodeBaseList
            Dim sourceIdentType As ObjectIdentType = NodeTypeToObjectIdentType(nodeBaseItem)
            ' List.Contains keeps the collection duplicate-free; selecting three items of the same
            ' type leaves one entry here.
            If Not list.Contains(sourceIdentType) Then
                list.Add(sourceIdentType)
            End If
        Next

        ' Same two-step test as the other overloads, run on the distinct types against the single
        ' target type computed above.
        For Each item In list
            If Not MoveAbilityMatrix.ContainsKey(item) OrElse Not MoveAbilityMatrix(item).Contains(targetObjectIdentType) Then
                Return False
            End If
        Next

        ' True only if every distinct source type has an entry whose list includes the target
        ' type.
        Return True
    End Function

    ''' <summary>
    ''' Check if all ObjectIdent in the list can be moved to takets-Object
    ''' </summary>
    ''' <param name="list">List of ObjectIdent to be moved</param>
    ''' <param name="target">Target-Object</param>
    ''' <returns>True, if all objects in the list can be moved the to target</returns>
    Public Shared Function IsAllowedToMoveMultipleObjectsIntoTarget(ByVal list As GartaNiaObjectList(Of ObjectIdent), ByVal target As NodeBase) As Boolean
        ' The target type here comes from GetTargetObjectIdentType, while the NodeBase-only
        ' overload uses NodeTypeToObjectIdentType for its target.
        Dim targetObjectIdentType As ObjectIdentType = GetTargetObjectIdentType(target)

        ' Delegates to the ObjectIdent/ObjectIdentType overload, which supplies the empty-list and
        ' lookup rules.
        Return IsAllowedToMoveMultipleObjectsIntoTarget(list, targetObjectIdentType)
    End Function

    Public Shared Function IsAllowedToMoveMultipleObjects(ByVal list As GartaNiaObjectList(Of NodeBase)) As Boolean
        ' Empty or missing selections are rejected here too.
        If list Is Nothing OrElse list.Count = 0 Then
            Return False
        End If

        For Each item In list
            Dim ot As ObjectIdentType = NodeTypeToObjectIdentType(item)

            ' Only checks that the source type has an entry; no target is involved. A key whose
            ' list is empty, such as 8388608, still passes here even though it fails every target
            ' check in the other overloads.
            If Not MoveAbilityMatrix.ContainsKey(ot) Then
                Return False
            End If
        Next

        ' Every item's type was found as a key.
        Return True
    End Function

    Public Shared Function IsAllowedToMoveMultipleObjects(ByVal objectsNodeTypeObjectIdentTypeList As GartaNiaObjectList(Of ObjectIdentType), ByVal target As ObjectIdentType) As Boolean
        ' Unlike the other overloads, there is no guard for Nothing or an empty list: For Each
        ' over Nothing throws NullReferenceException, and an empty list skips the loop and returns
        ' True.
        For Each ot As ObjectIdentType In objectsNodeTypeObjectIdentTypeList
            If Not MoveAbilityMatrix.ContainsKey(ot) OrElse Not MoveAbilityMatrix(ot).Contains(target) Then
                Return False
            End If
        Next

        ' Reached when the list is empty or every type passed both checks.
        Return True
    End Function


    ''' <summary>
    ''' Lazily built lookup from a source type's integer value to the target types it may be moved
    ''' into. Each overload reads it only through this property, so the table exists before any
    ''' lookup.
    ''' </summary>
    Private Shared ReadOnly Property MoveAbilityMatrix As Dictionary(Of Integer, List(Of ObjectIdentType))
        Get
            ' The table is filled only on the first access; later calls return the same instance.
            If _MoveAbilityMatrix Is Nothing Then

                '##############################################################
                ' Target Archivbereich
                '##############################################################

                ' Target Archivroot
                _MoveAbilityMatrix = New Dictionary(Of Integer, List(Of ObjectIdentType))
                ' The keys must stay distinct, because Dictionary.Add throws ArgumentException on
                ' a duplicate key during the first access. This block adds 21 keys, all different.
                _MoveAbilityMatrix.Add(1, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(1).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(1).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(1).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(1).Add(ObjectIdentType.OUFolder)
                _MoveAbilityMatrix(1).Add(ObjectIdentType.OU)

                ' Target OUFolder
                _MoveAbilityMatrix.Add(256, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(256).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(256).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(256).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(256).Add(ObjectIdentType.OUFolder)
                _MoveAbilityMatrix(256).Add(ObjectIdentType.OU)

                ' Target FileFolder
                _MoveAbilityMatrix.Add(2, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(2).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(2).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(2).Add(ObjectIdentType.FileFolder)

                ' Same first three entries as key 2, plus MediaFolder.
                _MoveAbilityMatrix.Add(33554432, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(33554432).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(33554432).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(33554432).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(33554432).Add(ObjectIdentType.MediaFolder)

                ' Same first three entries as key 2, plus EmailFolder.
                _MoveAbilityMatrix.Add(524288, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(524288).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(524288).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(524288).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(524288).Add(ObjectIdentType.EmailFolder)

                ' This key gets an empty list, so Contains is False for every target and every
                ' target check on this source type fails.
                _MoveAbilityMatrix.Add(8388608, New List(Of ObjectIdentType))

                '##############################################################
                ' Target WorkflowBereich
                '##############################################################

                ' Target Workflowroot
                _MoveAbilityMatrix.Add(8, New List(Of ObjectIdentType))
                ' Accepts the file types and WorkflowFolder.
                _MoveAbilityMatrix(8).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(8).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(8).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(8).Add(ObjectIdentType.WorkflowFolder)

                ' Target WorkflowFolder
                _MoveAbilityMatrix.Add(65536, New List(Of ObjectIdentType))
                ' The only target allowed here is WorkflowFolder; any other target type returns
                ' False.
                _MoveAbilityMatrix(65536).Add(ObjectIdentType.WorkflowFolder)

                '##############################################################
                ' Target ContactRoot
                '##############################################################
                _MoveAbilityMatrix.Add(16, New List(Of ObjectIdentType))
                ' Only OU is listed, so a source with value 16 is accepted only for target OU.
                _MoveAbilityMatrix(16).Add(ObjectIdentType.OU)

                '##############################################################
                ' Target ManOU(s)
                '##############################################################
                _MoveAbilityMatrix.Add(32, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(32).Add(ObjectIdentType.OUFolder)
                _MoveAbilityMatrix(32).Add(ObjectIdentType.OU)

                '##############################################################
                ' Target ManLineOUFolder
                '##############################################################
                _MoveAbilityMatrix.Add(128, New List(Of ObjectIdentType))
                ' Besides the file types, this list and key 16777216 include Document,
                ' DocumentShortCut, Picture, Video and Email.
                _MoveAbilityMatrix(128).Add(ObjectIdentType.Document)
                _MoveAbilityMatrix(128).Add(ObjectIdentType.DocumentShortCut)
                _MoveAbilityMatrix(128).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(128).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(128).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(128).Add(ObjectIdentType.Picture)
                _MoveAbilityMatrix(128).Add(ObjectIdentType.Video)
                _MoveAbilityMatrix(128).Add(ObjectIdentType.Email)

                ' Target ManFileFolder
                _MoveAbilityMatrix.Add(16777216, New List(Of ObjectIdentType))
                ' Same list as key 128, plus EmailFolder.
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.Document)
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.DocumentShortCut)
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.EmailFolder)
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.Picture)
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.Video)
                _MoveAbilityMatrix(16777216).Add(ObjectIdentType.Email)

                '##############################################################
                ' Target Contactfolder
                '##############################################################
                _MoveAbilityMatrix.Add(64, New List(Of ObjectIdentType))
                ' Keys 64 and 1024 get identical lists; a change to one has to be repeated for the
                ' other to keep them equal.
                _MoveAbilityMatrix(64).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(64).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(64).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(64).Add(ObjectIdentType.Document)
                _MoveAbilityMatrix(64).Add(ObjectIdentType.Picture)
                _MoveAbilityMatrix(64).Add(ObjectIdentType.Video)
                _MoveAbilityMatrix(64).Add(ObjectIdentType.Email)

                _MoveAbilityMatrix.Add(1024, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(1024).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(1024).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(1024).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(1024).Add(ObjectIdentType.Document)
                _MoveAbilityMatrix(1024).Add(ObjectIdentType.Picture)
                _MoveAbilityMatrix(1024).Add(ObjectIdentType.Video)
                _MoveAbilityMatrix(1024).Add(ObjectIdentType.Email)

                '##############################################################
                ' Target Template-Root(s)
                '##############################################################

                ' Target TempleFolder
                _MoveAbilityMatrix.Add(2048, New List(Of ObjectIdentType))
                ' Each template-related key lists only template folder or root types, so the file
                ' types are rejected for them.
                _MoveAbilityMatrix(2048).Add(ObjectIdentType.TemplateFolder)

                ' Target Template-TempleMailFolder
                _MoveAbilityMatrix.Add(4096, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(4096).Add(ObjectIdentType.TemplateMailFolder)
                ' Key 4096 accepts both the folder and the root type of its kind, as do keys 16384
                ' and 4194304.
                _MoveAbilityMatrix(4096).Add(ObjectIdentType.TemplateMailRoot)

                ' Target Template-ReportRoot
                _MoveAbilityMatrix.Add(16384, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(16384).Add(ObjectIdentType.TemplateReportFolder)
                _MoveAbilityMatrix(16384).Add(ObjectIdentType.TemplateReportRoot)

                ' Target TemplatePhraseLibraryRoot
                _MoveAbilityMatrix.Add(4194304, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(4194304).Add(ObjectIdentType.TemplatePhraseLibrarytFolder)
                _MoveAbilityMatrix(4194304).Add(ObjectIdentType.TemplatePhraseLibrarytRoot)

                '##############################################################
                ' Target MeidaRoot
                '##############################################################
                _MoveAbilityMatrix.Add(512, New List(Of ObjectIdentType))
                ' Keys 512 and 262144 list the same eight types in a different order; order does
                ' not matter, because only Contains is used.
                _MoveAbilityMatrix(512).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(512).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(512).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(512).Add(ObjectIdentType.Document)
                _MoveAbilityMatrix(512).Add(ObjectIdentType.MediaFolder)
                _MoveAbilityMatrix(512).Add(ObjectIdentType.Picture)
                _MoveAbilityMatrix(512).Add(ObjectIdentType.Email)
                _MoveAbilityMatrix(512).Add(ObjectIdentType.Video)

                _MoveAbilityMatrix.Add(262144, New List(Of ObjectIdentType))
                _MoveAbilityMatrix(262144).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(262144).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(262144).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(262144).Add(ObjectIdentType.Document)
                _MoveAbilityMatrix(262144).Add(ObjectIdentType.MediaFolder)
                _MoveAbilityMatrix(262144).Add(ObjectIdentType.Video)
                _MoveAbilityMatrix(262144).Add(ObjectIdentType.Email)
                _MoveAbilityMatrix(262144).Add(ObjectIdentType.Picture)

                '##############################################################
                ' Target EmailRoot
                '##############################################################
                _MoveAbilityMatrix.Add(1048576, New List(Of ObjectIdentType))
                ' The last entry: file types, Document, EmailFolder, Email, Video and Picture.
                _MoveAbilityMatrix(1048576).Add(ObjectIdentType.File)
                _MoveAbilityMatrix(1048576).Add(ObjectIdentType.FileShortCut)
                _MoveAbilityMatrix(1048576).Add(ObjectIdentType.FileFolder)
                _MoveAbilityMatrix(1048576).Add(ObjectIdentType.Document)
                _MoveAbilityMatrix(1048576).Add(ObjectIdentType.EmailFolder)
                _MoveAbilityMatrix(1048576).Add(ObjectIdentType.Email)
                _MoveAbilityMatrix(1048576).Add(ObjectIdentType.Video)
                _MoveAbilityMatrix(1048576).Add(ObjectIdentType.Picture)
            End If

            ' Returns the cached table, whether it was just built or built on an earlier call.
            Return _MoveAbilityMatrix
        End Get

    End Property

End Class

End Namespace
