Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports System.IO


Namespace Model.Providers

    ''' <summary>
    ''' Abstract contract for case files. Many members carry Optional parameters, and VB compiles
    ''' their defaults into each caller, so changing a default here only reaches callers once they
    ''' are rebuilt.
    ''' </summary>
    Public MustInherit Class File
        Inherits ProviderBase(Of Model.File)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.File
            Return Model.File.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"

        Public MustOverride Function LoadByMetaformField(fieldName As String, fieldValue As String) As Model.File

        ''' <summary>
        ''' isExists is ByRef, so the caller learns whether a file was found separately from the
        ''' returned record.
        ''' </summary>
        Public MustOverride Function LoadFilesByNumber(number As String, ByRef isExists As Boolean) As Model.File

        ''' <summary>
        ''' Only isLoadParts is required. Defaults: logAction False, loadSubjects True, loadAccounts
        ''' True, loadPartsContactData False, loadConversations False.
        ''' </summary>
        Public MustOverride Function LoadById(fileId As Integer, isLoadParts As Boolean,
                                              Optional logAction As Boolean = False,
                                              Optional loadSubjects As Boolean = True,
                                              Optional loadAccounts As Boolean = True,
                                              Optional loadPartsContactData As Boolean = False,
                                              Optional loadConversations As Boolean = False) As Model.File

        ''' <summary>
        ''' The parent is named by id and NodeType together.
        ''' </summary>
        Public MustOverride Function GetFileCountByParent(parentId As Integer, parentType As NodeType) As Integer

        Public MustOverride Function LoadNodeById(id As Integer) As Model.Nodes.File

#Region "LoadByPartOfNumber"

        Public MustOverride Function LoadByPartOfNumber(query As String) As GartaNiaObjectList(Of Model.File)

#End Region

#Region "UpdateMRU"

        Public MustOverride Sub UpdateMRU(userId As Integer, recordId As Integer)

#End Region

        ''' <summary>
        ''' documentIds is Optional ByRef with a default of Nothing. Callers that pass a list can
        ''' get ids back, and implementations must cope with Nothing.
        ''' </summary>
        Public MustOverride Sub ChangeFileType(currentTypeId As Integer, newTypeId As Integer, fileId As Integer, Optional ByRef documentIds As List(Of Integer) = Nothing)

        ''' <summary>
        ''' Eight positional arguments come first, seven of them Boolean, so their order is easy to
        ''' mix up; named arguments keep calls readable. callerSource defaults to
        ''' CallerSource.General.
        ''' </summary>
        Public MustOverride Function Save(file As Model.File, isPartSave As Boolean, isTaxonomySave As Boolean, isKeywordSave As Boolean, discardAnotherUserChanges As Boolean, overrideCreated As Boolean, overrideLastEdited As Boolean, cultureName As String, Optional ByRef documentIds As List(Of Integer) = Nothing, Optional callerSource As CallerSource = CallerSource.General) As Integer

        ''' <summary>
        ''' Returns a Boolean and takes the log action type, so the caller chooses which action type
        ''' is recorded.
        ''' </summary>
        Public MustOverride Function Delete(fileId As Integer, logActionType As Model.Log.LogEntry.ActionType) As Boolean

        Public MustOverride Function InUse(fileId As Integer) As Boolean

        ''' <summary>
        ''' Returns a String array rather than a Boolean, so more than one message can come back.
        ''' </summary>
        Public MustOverride Function ValidateNumber(fileId As Integer, number As String) As String()

        Public MustOverride Sub Move(moveFileId As Integer, moveToId As Integer, moveToNodeType As NodeType, offlineState As OfflineState, Optional logEntryData As String = "")

        Public MustOverride Function IsExists(fileId As Integer) As Boolean

        ''' <summary>
        ''' The ids arrive packed in one String, which the implementation has to parse.
        ''' </summary>
        Public MustOverride Function IsExistsMultiple(idListString As String) As Boolean

        ''' <summary>
        ''' Create report from metaform. Report will be saved to specified file.
        ''' Method has been copied from DocumentDB->OpenDBStorage class.
        ''' </summary>
        Public MustOverride Function CreateReport(fileId As Integer, reportTemplateId As Integer, cultureName As String, ByRef errorMessage As String) As Model.Document

        ''' <summary>
        ''' Argument order is parent first, child second.
        ''' </summary>
        Public MustOverride Function IsChild(parentId As Integer, childId As Integer) As Boolean

        ''' <summary>
        ''' Has two overloads: one takes the id and the other the loaded File. Both default
        ''' shortcutId to 0.
        ''' </summary>
        Public MustOverride Function CreateLinkToDNO(fileId As Integer, action As TypeDNOShortcutAction, Optional shortcutId As Integer = 0) As String

        ''' <remarks>For automatic delegate reference when document created in File.</remarks>
        Public MustOverride Function CreateLinkToDNO(file As Model.File, action As TypeDNOShortcutAction, Optional shortcutId As Integer = 0) As String

        ''' <summary>
        ''' countExecuteByOneBatch sets how many items one batch handles.
        ''' </summary>
        Public MustOverride Function ChangeChildrenByFileTypeFolderStruct(fileRolloutHistory As Model.DocumentsAndFiles.FileRolloutHistory, countExecuteByOneBatch As Integer) As Model.DocumentsAndFiles.FileRolloutResult

        ''' <summary>
        ''' Takes the ids in one String and returns a String.
        ''' </summary>
        Public MustOverride Function DeleteMultiple(fileIds As String) As String

        ''' <summary>
        ''' Has two overloads. The single-id form returns a Boolean. The String form returns a
        ''' dictionary keyed by Integer, so there is at most one entry per file id.
        ''' </summary>
        Public MustOverride Function SaveStatus(fileId As Integer, newStatus As Integer, Optional callerSource As CallerSource = CallerSource.General) As Boolean

        Public MustOverride Function SaveStatus(fileIds As String, newStatusId As Integer, Optional callerSource As CallerSource = CallerSource.General) As GartaNiaDictionary(Of Integer, String)

        ''' <summary>
        ''' Despite the Try prefix, it returns the record, not a Boolean. How a miss is reported is
        ''' up to the back-end.
        ''' </summary>
        Public MustOverride Function TryFindFileByName(parentId As Integer, parentType As NodeType, name As String) As Model.File

        ''' <summary>
        ''' For a value type, Nothing means its default, so parentType defaults to the enum value 0.
        ''' parentId also defaults to 0.
        ''' </summary>
        Public MustOverride Function RestoreFromAutomaticDiscardingRecycleBin(fileId As Integer, Optional parentId As Integer = 0, Optional parentType As NodeType = Nothing) As Boolean

        ''' <summary>
        ''' Update journal date field of the file.
        ''' </summary>
        Public MustOverride Sub UpdateJournalDate(fileId As Integer)

        ''' <summary>
        ''' Returns a list, so one identity can match several files.
        ''' </summary>
        Public MustOverride Function LoadByIdentity(identity As String) As GartaNiaObjectList(Of Model.File)

        ''' <remarks>
        ''' Files can viewed and opened by current user.
        ''' </remarks>
        Public MustOverride Function LoadMyOpenFiles(numberOfFiles As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

        ''' <remarks>
        ''' Files are opened by other users.
        ''' </remarks>
        Public MustOverride Function LoadOthersOpenFiles() As GartaNiaObjectList(Of Model.Nodes.NodeBase)

        ''' <summary>
        ''' Load files assigned to the current users organizational units.
        ''' </summary>
        Public MustOverride Function LoadFilesByOrganizationalUnit(groupId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

        ''' <summary>
        ''' Files in the last recently used department have not yet been migrated to the new recently used departments.
        ''' </summary>
        Public MustOverride Function LoadDepartmentFiles(numberOfFiles As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

        ''' <summary>
        ''' publicAccessStatus is a plain Integer, not an enum.
        ''' </summary>
        Public MustOverride Function SavePACFileToNoteRelation(fileId As Integer, noteId As Integer, publicAccessStatus As Integer) As Boolean

        Public MustOverride Function DeletePACFileToNoteRelation(fileId As Integer, noteId As Integer) As Boolean

        ''' <summary>
        ''' Returns Note records rather than ids.
        ''' </summary>
        Public MustOverride Function LoadNoteIdByPACFileId(fileId As Integer) As GartaNiaObjectList(Of Model.Note)

        ''' <summary>
        ''' For compatible add one by one coma separated idetifiers.
        ''' </summary>
        Public MustOverride Function SavePACFileToNoteRelationByIdString(fileId As Integer, noteString As String, publicAccessStatus As Integer) As Boolean

        ''' <summary>
        ''' For compatible add one by one coma separated idetifiers.
        ''' </summary>
        Public MustOverride Function DeletePACFileToNoteRelationByIdString(fileId As Integer, noteString As String) As Boolean

        ''' <summary>
        ''' Genarete PAC zip file.
        ''' </summary>
        Public MustOverride Function PacToZip(fileId As Integer) As String

        ''' <summary>
        ''' Get the child sorting order from the table (ChildSortOrder) according to the log.
        ''' </summary>
        ''' <param name="fileId">The file whose sorting order we want to get.</param>
        ''' <returns>Returns ascending/descending sorting.</returns>
        Public MustOverride Function GetFileSortingOrder(fileId As Integer) As System.ComponentModel.ListSortDirection

        ''' <summary>
        ''' Lock and Unlock return nothing, so a caller gets no result telling whether the lock was
        ''' taken or released.
        ''' </summary>
        Public MustOverride Sub Lock(fileId As Integer)

        Public MustOverride Sub Unlock(fileId As Integer)

        ''' <summary>
        ''' Discard changes has been made except move and archive save.
        ''' </summary>
        ''' <param name="fileId"></param>
        ''' <remarks>
        ''' Restore last archived state.
        ''' </remarks>
        Public MustOverride Sub Discard(fileId As Integer)

        ''' <summary>
        ''' synchronizeSource comes before synchronizeId, the reverse of the order in the name.
        ''' logViewProperties defaults to True.
        ''' </summary>
        Public MustOverride Function LoadBySynchronizeIdAndSource(synchronizeSource As Integer, synchronizeId As String, Optional logViewProperties As Boolean = True) As Model.File

        ''' <summary>
        ''' includeEmptyFolders defaults to False.
        ''' </summary>
        Public MustOverride Function GetPathToZIP(nodeID As Integer, nodeType As Enums.NodeType, Optional includeEmptyFolders As Boolean = False) As Model.GeneralZIP.ZipNode


        Public MustOverride Function LoadFileByNumberNoPermission(number As String) As Model.File

        ''' <summary>
        ''' Returns a list, so one part can be linked to several files.
        ''' </summary>
        Public MustOverride Function LoadByPartId(partId As Integer, partTableId As TableId, FieldId As Integer) As GartaNiaObjectList(Of Model.File)

#End Region

    End Class

End Namespace
